' Loads, saves and commits the state of simulated switch labs, which is kept in a Jet database and
' in text files under gstrpath; module-wide fields hold the connection, the current lab and the
' CLI prompt state. procto_loadlab first saves the previous lab. It then either restores a saved
' attempt from user_conf, or copies the lab's config file into three working .jcf files and fills
' the database from the matching .tbl file through load_tables1. Several tables come in three
' sets: _temp is the working copy, _pmt the committed copy and _roll the copy from before the last
' commit; load_tables1 fills _pmt and mirrors it into _temp, and procto_commit shifts _pmt into
' _roll and _temp into _pmt. Saving grades the lab from answer counts, commits, and writes the
' committed tables as a .tbl text file that load_tables1 reads back. procto_accdatabase must run
' first, since every routine here uses the shared connection con.
Imports System.Data.OleDb
Imports System.IO
Module modswitchsim
    ''' <summary>
    ''' Base folder for the database, the working .jcf files and user_conf; every other path here is
    ''' joined to it with a leading backslash, so it is expected to have no trailing separator.
    ''' </summary>
    Public gstrpath As String
    ''' <summary>
    ''' Single shared connection opened by procto_accdatabase; every query and command in this
    ''' module runs on it, so it must be open before any other routine is called.
    ''' </summary>
    Public con As OleDbConnection
    Public mnulabmanual As Boolean = False
    ''' <summary>
    ''' CLI state set when a lab loads: prompt is "&gt;", cli_prompt is "user@" plus the user device
    ''' plus prompt, and procto_loadlab sets mode to "om".
    ''' </summary>
    Public mode, cli_prompt, prompt As String
    ''' <summary>
    ''' Set by fetch_deviceused_index from the first column of the Device row whose name matches
    ''' user_device; it is left unchanged when no row matches.
    ''' </summary>
    Public dev_used_ind As Integer
    ''' <summary>
    ''' Set by fetch_deviceused_index from the second column of the matching Device row.
    ''' </summary>
    Public device_cat As String
    ''' <summary>
    ''' Both device names are taken from row 0 of user_System_devices_map, so after a load they hold
    ''' the first name read from dev_names.
    ''' </summary>
    Public system_device As String
    Public user_device As String
    Public telnet_session As Boolean
    Public user_host As String
    Public config_modified As Boolean
    ''' <summary>
    ''' Reset to 0 by delete_tableentry on every fresh lab load.
    ''' </summary>
    Public guard_band As Integer
    ''' <summary>
    ''' Reset to an empty string by delete_tableentry on every fresh lab load.
    ''' </summary>
    Public poemanage As String
    Public gstrVLinkPair() As String
    ''' <summary>
    ''' Six rows (indexes 0 to 5) by two columns; fetch_devicenames writes the same dev_names value
    ''' into both columns of each row.
    ''' </summary>
    Public user_System_devices_map(5, 1) As String
    ''' <summary>
    ''' ndgmpath is the network image path, written to and read from the &lt;netpath&gt; section of
    ''' a .tbl file; strjfilepath is the current .tbl path, and save_labcompleted does nothing while
    ''' it is empty.
    ''' </summary>
    Public cmd_banner, ndgmpath, strjfilepath As String
    ''' <summary>
    ''' Description text collected from a .tbl file's &lt;description&gt; section; load_tables1
    ''' appends to it, so callers clear it before loading.
    ''' </summary>
    Public net_des As String
    Public not_bkspace As Boolean
    Public lab_name As String
    Public not_first_cmd As Boolean
    Public uparrow_cmd As Integer
    Public tel_from_sys_dev, tel_from_use_dev As String
    Public gblnnetdgmclose As Boolean
    ''' <summary>
    ''' Set to True as soon as procto_loadlab is entered, even when the lab is then refused.
    ''' </summary>
    Public frm_load_labs As Boolean = False
    Public strparentnode As String = ""
    ''' <summary>
    ''' Receives the lab index that was current before a new lab loads; it is left as is when no lab
    ''' was loaded (index 0).
    ''' </summary>
    Public gintprevlabind As Integer = 0
    ''' <summary>
    ''' Database index of the loaded lab; 0 means no lab, and save_labcompleted does nothing in that
    ''' case.
    ''' </summary>
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    ''' <summary>
    ''' Console command text rebuilt by save_userconsolecommandsdetails each time it runs; it holds
    ''' the last text written to the .txt file.
    ''' </summary>
    Public strtmpuserconsolecommands As String
    Public intlabattemptedcnt As Integer

    ''' <summary>
    ''' Opens con on junos_switchsim.mdb in gstrpath using the Jet 4.0 provider; an exception while
    ''' opening is caught and not rethrown.
    ''' </summary>
    Public Sub procto_accdatabase()
        Try
            con = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<database-password>")
            con.Open()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the simulator to a new lab. It saves the outgoing lab, resets grading counters,
    ''' resolves the lab index by name, and then either restores a saved attempt or builds fresh
    ''' state from the lab's files.
    ''' </summary>
    Public Sub procto_loadlab(ByVal lab_path As String, ByVal strtmplabname As String)
        frm_load_labs = True
        Dim strconfigfile As String
        ' An empty lab_path ends the call after the message, before anything is saved or reset;
        ' only frm_load_labs has changed by then.
        If lab_path = "" Then
            MsgBox("Demo version doesn't support this lab", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Must run before gintlabind is replaced, because it grades and saves the lab that is
        ' still recorded as current.
        save_labcompleted()
        If gintlabind <> 0 Then
            gintprevlabind = gintlabind
        End If
        gintlabcomplete = 0
        gblnlabsuccess = False
        intlabattemptedcnt = 0
        net_des = ""
        lab_name = strtmplabname
        ' lab_path is joined directly to gstrpath, so the value passed in must begin with a path
        ' separator.
        lab_path = gstrpath & lab_path
        gintlabind = functoret_labind_forlabname()
        ' A non-empty result is the name of a saved configuration in user_conf, returned only for
        ' a completed lab whose file still exists.
        strconfigfile = functocheck_labattempted()

        If strconfigfile <> "" Then
            ' The restore path returns here, without clearing tables, seeding stp_details_temp or
            ' setting mode.
            lastattempted_configfile(strconfigfile)
            Exit Sub
        End If
        ' The three working .jcf files start as identical copies of the lab's file; this must come
        ' before procto_commit or save_labattempted_configurationfile read jconfig_pmt.jcf.
        readfrom_exportedfile(lab_path)
        fetch_netdgmpath_fromfile(lab_path)
        ' fetch_tableentriesfrom_file also sets strjfilepath; for "C:\labs\vlan1.jcf" it returns
        ' "C:\labs\vlan1.tbl", which load_tables1 then loads.
        load_tables1(fetch_tableentriesfrom_file(lab_path))
        fetch_devicenames()
        ' Needs the Device table that load_tables1 rebuilds and the user_device that
        ' fetch_devicenames sets, so it must follow both calls.
        fetch_deviceused_index()
        'inititalises the cli
        delete_tableentry()
        ' Runs after delete_tableentry, which has emptied the STP, VSTP, VLAN and PoE-details
        ' tables in both _pmt and _temp, including the rows load_tables1 wrote; stp_details_temp
        ' then holds exactly one row per device.
        insert_deviceinfo_tostptable()
        user_host = "user@" + user_device
        prompt = ">"
        ' With user_device "sw1" this gives the prompt "user@sw1>".
        cli_prompt = user_host + prompt
        mode = "om"
        lab_path = ""
    End Sub
    ''' <summary>
    ''' Restores a saved attempt. The saved .jcf in user_conf is copied over the three working .jcf
    ''' files, then the sibling .tbl file is loaded and the device and prompt state is rebuilt from
    ''' it.
    ''' </summary>
    Private Sub lastattempted_configfile(ByVal strconfigfilename As String)
        Dim inf As Integer
        Dim ocf1, ocf2, ocf3 As Integer
        Dim strconfig As String
        Dim strnetpath, strtblname, struserconsolecmdsfilename As String

        'inititalises the cli
        strconfigfilename = gstrpath + "\user_conf\" + strconfigfilename
        If strconfigfilename <> "" Then
            inf = FreeFile()
            FileOpen(inf, strconfigfilename, OpenMode.Input)
            ocf1 = FreeFile()
            FileOpen(ocf1, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
            ocf2 = FreeFile()
            FileOpen(ocf2, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
            ocf3 = FreeFile()
            FileOpen(ocf3, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
            While Not EOF(inf)
                strconfig = LineInput(inf)
                PrintLine(ocf1, strconfig)
                PrintLine(ocf2, strconfig)
                PrintLine(ocf3, strconfig)
            End While
            FileClose(inf)
            FileClose(ocf1)
            FileClose(ocf2)
            FileClose(ocf3)
            ' Cleared before load_tables1, which appends the file's description to it.
            net_des = ""
            Dim i As Integer
            Dim strpath, strfname As String
            Dim ustrfname() As String

            i = InStrRev(strconfigfilename, "\")
            strpath = Left(strconfigfilename, i)
            strfname = Right(strconfigfilename, Len(strconfigfilename) - Len(strpath))
            ustrfname = Split(strfname, ".")
            strfname = ustrfname(0)

            For i = 1 To UBound(ustrfname) - 1
                strfname += "." & ustrfname(i)
            Next
            strfname += "."
            strfname = strpath & strfname & "tbl"
            ' load_tables1 may replace ndgmpath and strjfilepath with the values stored in the
            ' file's <netpath> section.
            load_tables1(strfname)
            fetch_devicenames()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            fetch_deviceused_index()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            user_host = "user@" + user_device
            prompt = ">"
            cli_prompt = user_host + prompt
            MsgBox("Configuration loaded successfully to the simulator")
        End If
    End Sub

    ''' <summary>
    ''' Returns the saved configuration file name for the current lab, or an empty string. It also
    ''' overwrites lab_name with the name stored in that lab's row.
    ''' </summary>
    Private Function functocheck_labattempted() As String
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim blnlabcompleted As Boolean
        Dim strconfigfname As String = ""
        cmd = New OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' Columns are read by position: 4 is the completed flag, 7 the saved configuration
            ' file name (DBNull becomes an empty string) and 1 the lab name.
            blnlabcompleted = dr(4)
            strconfigfname = IIf(IsDBNull(dr(7)), "", dr(7))
            lab_name = dr(1)
        End If
        dr.Close()
        ' A name is returned only when all three hold: the lab is marked completed, the name is
        ' neither empty nor "NA", and the file exists in user_conf. Any other case, including no
        ' matching row, gives an empty string.
        If blnlabcompleted Then
            If strconfigfname <> "" And strconfigfname <> "NA" Then

                functocheck_labattempted = strconfigfname
                If Not check_configurationfile_exists(strconfigfname) Then
                    functocheck_labattempted = ""
                End If

            Else
                functocheck_labattempted = ""
            End If
        Else
            functocheck_labattempted = ""
        End If
    End Function

    Private Function check_configurationfile_exists(ByVal strconfigfname As String) As Boolean
        If File.Exists(gstrpath + "\user_conf\" + strconfigfname) Then
            check_configurationfile_exists = True
        Else
            check_configurationfile_exists = False
        End If
    End Function

    ''' <summary>
    ''' When no row matches lab_name, the function's return value is never assigned and it yields 0,
    ''' which the rest of the module treats as no lab.
    ''' </summary>
    Private Function functoret_labind_forlabname() As Integer
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select labind from Lab_DemoExercises where labname=?", con)
        ' Concatenating with an empty string turns a Nothing lab_name into an empty string.
        cmd.Parameters.AddWithValue("@labname", lab_name & "")
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            functoret_labind_forlabname = dr(0)
        End If
        dr.Close()
    End Function

    ''' <summary>
    ''' Grades and stores the current lab before another lab replaces it. Nothing happens unless a
    ''' lab is loaded and strjfilepath is set.
    ''' </summary>
    Public Sub save_labcompleted()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim blnlabcompleted As Boolean
        Dim intanswers, intanswerscorrect, intlabcompletedstatus As Integer
        Dim blnlabreset As Boolean
        If gintlabind <> 0 And strjfilepath <> "" Then


            cmd = New OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                ' Column 6 of the lab's row is the reset flag; with no matching row it stays False
                ' and the save path runs.
                blnlabreset = dr(6)
            End If
            dr.Close()
            If Not blnlabreset Then
                cmd = New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind, con)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    intanswers = dr(0)
                End If
                dr.Close()

                cmd = New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    intanswerscorrect = dr(0)
                End If
                dr.Close()

                ' Completion needs at least one correct answer and no wrong ones: 4 answers with 4
                ' correct completes, 4 with 3 does not, and 0 with 0 does not.
                If intanswerscorrect <> 0 Then

                    If intanswers = intanswerscorrect Then
                        blnlabcompleted = True
                    End If
                End If
                ' Both branches mark the lab as last attempted; only lab_completed differs.
                If blnlabcompleted = True Then

                    Call New OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=yes where labind=" & gintlabind, con).ExecuteNonQuery()

                Else
                    Call New OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=No where labind=" & gintlabind, con).ExecuteNonQuery()

                End If
                ' The commit runs first, so the snapshot saved next reflects the promoted _temp
                ' data and jconfig_tmp.jcf.
                procto_commit()
                save_labattempted_configurationfile()
            Else
                ' When the lab's reset flag (column 6) is set, nothing is saved. lab_reset is then
                ' cleared on this lab's row only.
                cmd = New OleDbCommand("update Lab_DemoExercises set lab_reset=no where labind=?", con)
                cmd.Parameters.AddWithValue("@labind", gintlabind)
                cmd.ExecuteNonQuery()
            End If


        End If


    End Sub

    ''' <summary>
    ''' Writes the current attempt into user_conf as a .jcf copy of jconfig_pmt.jcf, with a sibling
    ''' .tbl file of table data and a .txt file of console commands. The .jcf name is also stored on
    ''' the lab's row.
    ''' </summary>
    Private Sub save_labattempted_configurationfile()
        Dim i, inf, outf As Integer
        Dim strconf As String = ""
        Dim strconfigfilename, strconfigbakfilename, strconsolecmdsfilename, strtblfilename As String

        If strjfilepath <> "" Then


            i = InStrRev(strjfilepath, "\")

            ' Uses the file name of strjfilepath up to its first dot: "C:\labs\vlan1.tbl" with lab
            ' index 7 becomes "vlan1_jdemo_7.jcf".
            strconfigfilename = Mid(strjfilepath, i + 1)
            strconfigfilename = Split(strconfigfilename, ".")(0)

            strconfigfilename = strconfigfilename & "_jdemo_" & gintlabind & ".jcf"

            Dim cmdupd As New OleDbCommand("update Lab_DemoExercises set lab_conf_filename=? where labind=" & gintlabind, con)
            ' Only the bare file name is stored, without the user_conf folder; readers of the row
            ' add the folder back.
            cmdupd.Parameters.AddWithValue("@confname", strconfigfilename)
            cmdupd.ExecuteNonQuery()
            strconfigfilename = gstrpath & "\user_conf\" & strconfigfilename

            Dim strconfig As String

            inf = FreeFile()
            FileOpen(inf, gstrpath & "\jconfig_pmt.jcf", OpenMode.Input)
            outf = FreeFile()
            FileOpen(outf, strconfigfilename, OpenMode.Output)

            While Not EOF(inf)
                strconfig = LineInput(inf)
                PrintLine(outf, strconfig)
            End While
            FileClose(inf)
            FileClose(outf)

            Dim strpath, strfname, strtmpfname, strtblname As String
            Dim ustrfname() As String

            ' Same last-extension swap used when restoring, so the saved pair is
            ' "vlan1_jdemo_7.jcf" and "vlan1_jdemo_7.tbl" in user_conf; the console file keeps
            ' only the part before the first dot, giving "vlan1_jdemo_7.txt".
            i = InStrRev(strconfigfilename, "\")
            strpath = Left(strconfigfilename, i)
            strfname = Right(strconfigfilename, Len(strconfigfilename) - Len(strpath))
            ustrfname = Split(strfname, ".")
            strfname = ustrfname(0)
            strtmpfname = ustrfname(0)

            For i = 1 To UBound(ustrfname) - 1
                strfname += "." & ustrfname(i)
            Next
            strfname += "."
            strtblname = strpath & strfname & "tbl"
            strtmpfname = strpath & strtmpfname & ".txt"
            save_tables(strtblname)
            save_userconsolecommandsdetails(strtmpfname)
        End If
    End Sub
    ''' <summary>
    ''' Writes the user's console answers for the current lab to strfilename, one line per row whose
    ''' userans flag is set.
    ''' </summary>
    Private Sub save_userconsolecommandsdetails(ByVal strfilename As String)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim [of] As Integer
        Dim tstr, struser, strhost, strcmds As String
        strtmpuserconsolecommands = ""
        cmd = New OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=yes", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            tstr = dr(1)
            strhost = dr(2)
            strhost = "user" + "@" + strhost
            strcmds = dr(3)
            ' Each line is "user@" + column 2 + column 3 + column 1; with columns 1, 2 and 3
            ' holding "A", "B" and "C" the line is "user@BCA".
            tstr = strhost & strcmds & tstr
            strtmpuserconsolecommands += tstr & vbNewLine
        End While
        dr.Close()
        [of] = FreeFile()
        FileOpen([of], strfilename, OpenMode.Output)
        ' PrintLine adds its own line end after the text, which already ends with a newline.
        PrintLine([of], strtmpuserconsolecommands)
        FileClose([of])
    End Sub
    ''' <summary>
    ''' Writes the committed tables as one text file in a fixed section order. The
    ''' &lt;description&gt; and &lt;netpath&gt; blocks go last because load_tables1 stops reading at
    ''' &lt;description&gt;, so any table section after it would be taken as description text.
    ''' </summary>
    Private Sub save_tables(ByVal strFileName As String)
        Dim [of], i, intfieldcount As Integer
        Dim blnuse As Boolean
        [of] = FreeFile()
        FileOpen([of], strFileName, OpenMode.Output)
        save_devnames_tofile([of])
        save_dev_modelinfotofile([of])
        save_interface_details_pmt_tofile([of])
        save_vlan_details_tofile([of])
        save_vlan_interfacedetails_tofile([of])
        save_stpdetails_tofile([of])
        save_stpinterfacedetails_tofile([of])
        save_vstpdetails_tofile([of])
        save_vstpinterfacedetails_tofile([of])
        save_poe_intdetails_tofile([of])
        save_poe_details_tofile([of])
        PrintLine([of], "<description>")
        PrintLine([of], net_des)
        PrintLine([of], "<netpath>")
        PrintLine([of], ndgmpath)
        FileClose([of])
    End Sub
    ''' <summary>
    ''' Writes one .tbl section: a "&lt;poe_details_pmt&gt;" header, then for each row one "column :
    ''' value" line per field followed by "[EOR]". The first reader only supplies the column count.
    ''' The header is written even when the table has no rows, and load_tables1 then clears that
    ''' table on reload.
    ''' </summary>
    Private Sub save_poe_details_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM poe_details_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<poe_details_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM poe_details_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                ' load_tables1 splits on the first colon only, so values that contain colons
                ' survive, and it trims the spaces around " : ".
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Same section format as save_poe_details_tofile, for poe_intdetails_pmt; load_tables1 copies
    ''' this table into poe_intdetails_temp after reloading it.
    ''' </summary>
    Private Sub save_poe_intdetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<poe_intdetails_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for vstp_interfacedet_pmt; on reload its columns must still be in the
    ''' order written here, because values are matched by position.
    ''' </summary>
    Private Sub save_vstpinterfacedetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<vstp_interfacedet_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for vstp_details_pmt.
    ''' </summary>
    Private Sub save_vstpdetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<vstp_details_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for stp_interfacedet_pmt.
    ''' </summary>
    Private Sub save_stpinterfacedetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<stp_interfacedet_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for stp_details_pmt.
    ''' </summary>
    Private Sub save_stpdetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM stp_details_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<stp_details_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM stp_details_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Same section format, for vlan_interfacedet_pmt.
    ''' </summary>
    Private Sub save_vlan_interfacedetails_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<vlan_interfacedet_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Same section format, for vlan_details_pmt.
    ''' </summary>
    Private Sub save_vlan_details_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<vlan_details_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Same section format, for interface_details_pmt.
    ''' </summary>
    Private Sub save_interface_details_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        Dim blnuse As Boolean
        cmd = New OleDbCommand("select * from interface_details_pmt", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<interface_details_pmt>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("select * from interface_details_pmt", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for dev_names; this section comes first in the file, and after a reload
    ''' fetch_devicenames and insert_deviceinfo_tostptable read it back from the database.
    ''' </summary>
    Private Sub save_devnames_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("SELECT * FROM dev_names ", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<dev_names>")
        intfieldcount = dr.FieldCount()
        i = 0
        dr.Close()
        cmd = New OleDbCommand("SELECT * FROM dev_names ", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same section format, for devmodel_info, which load_tables1 later uses through
    ''' fetchdevmodel_det to rebuild the Device table.
    ''' </summary>
    Private Sub save_dev_modelinfotofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim i, intfieldcount As Integer
        Dim strrec As String
        cmd = New OleDbCommand("select * from devmodel_info", con)
        dr = cmd.ExecuteReader
        dr.Read()
        PrintLine(if1, "<devmodel_info>")
        intfieldcount = dr.FieldCount()
        dr.Close()
        i = 0
        cmd = New OleDbCommand("select * from devmodel_info", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            For i = 0 To intfieldcount - 1
                strrec = dr.GetName(i) & " : " & dr(i)
                PrintLine(if1, strrec)
            Next
            PrintLine(if1, "[EOR]")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Promotes the working state to committed state, for both the .jcf files and each tracked
    ''' table group. The committed config is first saved as jconfig_roolback.jcf, then
    ''' jconfig_tmp.jcf replaces jconfig_pmt.jcf.
    ''' </summary>
    Private Sub procto_commit()

        Dim inf, ourbakf, ocf, i As Integer
        Dim strconfig, strhost As String
        ocf = FreeFile()
        FileOpen(ocf, gstrpath & "\jconfig_pmt.jcf", OpenMode.Input)
        ourbakf = FreeFile()
        FileOpen(ourbakf, gstrpath & "\jconfig_roolback.jcf", OpenMode.Output)
        While Not EOF(ocf)
            strconfig = LineInput(ocf)
            PrintLine(ourbakf, strconfig)
        End While
        FileClose(ocf)
        FileClose(ourbakf)
        ' For each table group the order is: empty _roll, copy _pmt into it, empty _pmt, copy
        ' _temp into it; reversing the first two pairs would lose the previous committed rows. The
        ' statements run one at a time with no transaction, so a failure partway leaves earlier
        ' groups already moved.
        Call New OleDbCommand("DELETE * from interface_details_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from interface_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_details_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_interfacedet_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_intdetails_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_intdetails_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_details_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con).ExecuteNonQuery()


        Call New OleDbCommand("delete * from stp_details_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_interfacedet_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con).ExecuteNonQuery()


        Call New OleDbCommand("delete * from vstp_details_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_interfacedet_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from interface_holdtime_roll", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from interface_holdtime_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", con).ExecuteNonQuery()

        ' Copied only after the tables, so jconfig_pmt.jcf still held the old committed config
        ' when the rollback copy was made at the start.
        inf = FreeFile()
        FileOpen(inf, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        ocf = FreeFile()
        FileOpen(ocf, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
        While Not EOF(inf)
            strconfig = LineInput(inf)
            PrintLine(ocf, strconfig)
        End While
        FileClose(inf)
        FileClose(ocf)
    End Sub

    ''' <summary>
    ''' Rebuilds user_System_devices_map from dev_names in read order and sets system_device and
    ''' user_device from its first row. An empty dev_names leaves both names as empty strings, and a
    ''' seventh row would go past the array's upper bound of 5.
    ''' </summary>
    Public Sub fetch_devicenames()
        Dim i As Integer
        Dim dr As OleDbDataReader
        For i = 0 To UBound(user_System_devices_map, 1)
            user_System_devices_map(i, 0) = ""
            user_System_devices_map(i, 1) = ""
        Next i
        Dim cmd As New OleDbCommand("select * from dev_names", con)
        dr = cmd.ExecuteReader
        i = 0
        While dr.Read()
            user_System_devices_map(i, 0) = dr(1)
            user_System_devices_map(i, 1) = dr(1)
            i = i + 1
        End While
        dr.Close()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)
    End Sub

    Private Sub procto_delete_interface_holdtimetable()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Looks up a lab path in gstrpath\loadlabs.txt. The file holds "key = value" lines; the line
    ''' that follows "labname = &lt;lab_name&gt;" supplies the value that is returned. For "labname
    ''' = Vlan" followed by "path = \labs\vlan.jcf", the result is "\labs\vlan.jcf".
    ''' </summary>
    Private Function fetch_labpath_fromfile() As String
        Dim inf As Integer
        Dim tstr As String
        Dim ustr() As String
        Dim strlabname As String = ""
        inf = FreeFile()
        FileOpen(inf, gstrpath & "\loadlabs.txt", OpenMode.Input)
        While Not EOF(inf)
            tstr = LineInput(inf)
            ' A blank line ends the search with an empty result, so entries after it are never
            ' reached.
            If Trim(tstr) = "" Then
                strlabname = ""
                fetch_labpath_fromfile = strlabname
                FileClose(inf)
                Exit Function
            End If
            ' Every line read before the match must contain "=", since the code reads the part
            ' after it.
            ustr = Split(tstr, "=")
            ustr(0) = Trim(ustr(0))
            ustr(1) = Trim(ustr(1))
            If ustr(0) = "labname" AndAlso ustr(1) = lab_name Then
                tstr = LineInput(inf)
                ustr = Split(tstr, "=")
                strlabname = Trim(ustr(1))
                Exit While
            End If
        End While
        FileClose(inf)
        fetch_labpath_fromfile = strlabname
    End Function

    ''' <summary>
    ''' Copies the given file line by line into jconfig_pmt.jcf, jconfig_tmp.jcf and
    ''' jconfig_tmp1.jcf, overwriting all three. FreeFile is called after each open so the four
    ''' handles differ.
    ''' </summary>
    Private Sub readfrom_exportedfile(ByVal strfname As String)
        Dim inf, outf, outtmpf, outtmpf1 As Integer
        Dim strconfig As String
        strconfig = ""
        inf = FreeFile()
        FileOpen(inf, strfname, OpenMode.Input)
        outf = FreeFile()
        FileOpen(outf, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
        outtmpf = FreeFile()
        FileOpen(outtmpf, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
        outtmpf1 = FreeFile()
        FileOpen(outtmpf1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
        While Not EOF(inf)
            strconfig = LineInput(inf)
            PrintLine(outf, strconfig)
            PrintLine(outtmpf, strconfig)
            PrintLine(outtmpf1, strconfig)
        End While
        FileClose(inf)
        FileClose(outf)
        FileClose(outtmpf)
        FileClose(outtmpf1)
    End Sub

    ''' <summary>
    ''' Empties the STP, VSTP and VLAN tables and poe_details in both _temp and _pmt, and resets
    ''' guard_band and poemanage. interface_details, poe_intdetails and interface_holdtime are left
    ''' as they are.
    ''' </summary>
    Public Sub delete_tableentry()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from stp_details_temp", con)
        cmd.ExecuteNonQuery()

        Call New OleDbCommand("delete * from stp_details_pmt", con).ExecuteNonQuery()

        Call New OleDbCommand("delete * from stp_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_interfacedet_pmt", con).ExecuteNonQuery()


        Call New OleDbCommand("delete * from vstp_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_interfacedet_pmt", con).ExecuteNonQuery()

        Call New OleDbCommand("delete * from vlan_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_details_temp", con).ExecuteNonQuery()
        guard_band = 0
        poemanage = ""
    End Sub
    ''' <summary>
    ''' Sets ndgmpath to the same folder and base name as strfname with the last extension replaced
    ''' by "jpg": "C:\labs\vlan1.jcf" gives "C:\labs\vlan1.jpg".
    ''' </summary>
    Public Sub fetch_netdgmpath_fromfile(ByVal strfname As String)
        Dim i As String
        Dim strpath, strfnamenoext As String
        Dim ustrfname() As String

        ' i is a String, so the position returned by InStrRev is stored as text and converted back
        ' to a number by Left and Right.
        i = InStrRev(strfname, "\")
        strpath = Left(strfname, i)
        ustrfname = Split(Right(strfname, Len(strfname) - i), ".")
        strfnamenoext = ustrfname(0)

        For j As Integer = 1 To UBound(ustrfname) - 1
            strfnamenoext += "." & ustrfname(j)
        Next
        strfnamenoext += "."
        ndgmpath = strpath & strfnamenoext & "jpg"
    End Sub

    ''' <summary>
    ''' Returns strfname with its last extension replaced by "tbl" and also stores the result in
    ''' strjfilepath, which enables saving in save_labcompleted.
    ''' </summary>
    Public Function fetch_tableentriesfrom_file(ByVal strfname As String) As String
        Dim i As Integer
        Dim strpath, strfnamenoext, strtablefname As String
        Dim ustrfname() As String

        i = InStrRev(strfname, "\")
        strpath = Left(strfname, i)
        strtablefname = Right(strfname, Len(strfname) - i)
        ' The split runs on the whole path, and all segments except the last are joined back
        ' together, so dots in folder names are kept: "C:\my.labs\v1.jcf" gives
        ' "C:\my.labs\v1.tbl".
        ustrfname = Split(strfname, ".")
        strtablefname = ustrfname(0)
        For i = 1 To UBound(ustrfname) - 1
            strtablefname += "." & ustrfname(i)
        Next
        strtablefname += "."
        strtablefname += "tbl"
        fetch_tableentriesfrom_file = strtablefname
        strjfilepath = strtablefname
    End Function

    ''' <summary>
    ''' Rebuilds database tables from a .tbl file. Each "&lt;name&gt;" header clears that table and
    ''' reads its column names and types. Value lines are turned into SQL literals, and each "[EOR]"
    ''' inserts one row. Afterwards each _temp table is refreshed from its _pmt copy and the Device
    ''' table is rebuilt.
    ''' </summary>
    Public Sub load_tables1(ByVal strFileName As String)
        Dim i, iinfo As Integer
        Dim dr As OleDbDataReader
        Dim strTabRec As String
        Dim strTabName As String = ""
        Dim strFields() As String
        Dim tmpstrFields() As String
        Dim if1, ftypes As Integer
        Dim strtmpf, strntype, strval As String
        Dim ustrtypes(), strsqlstr, strinsfld As String
        strinsfld = ""
        if1 = FreeFile()
        ReDim tmpstrFields(0)
        FileOpen(if1, strFileName, OpenMode.Input)
        Try
        While Not EOF(if1)
            strTabRec = LineInput(if1)
            ' Everything after "<description>" is description text up to "<netpath>" or
            ' "<dev_coordinates>", and the lines are joined with no separator. The outer loop then
            ' ends, so nothing later in the file is read.
            If strTabRec = "<description>" Then
                While Not EOF(if1)
                    strTabRec = LineInput(if1)
                    If strTabRec = "<netpath>" Then
                        strTabRec = LineInput(if1)
                        ndgmpath = strTabRec
                        ' Derives the .tbl path from the stored image path by swapping its
                        ' extension, so a restored lab points strjfilepath at the original lab's
                        ' table file.
                        strjfilepath = functo_rettablefilepath(ndgmpath)
                        Exit While
                    ElseIf strTabRec = "<dev_coordinates>" Then
                        Exit While
                    End If
                    net_des = net_des & strTabRec

                End While


                Exit While

            Else

                ' Any line containing "<" anywhere is treated as a section header, so a value line
                ' must not contain that character.
                If InStr(strTabRec, "<") = 0 Then
                    If StrComp(strTabRec, "[EOR]") = 0 Then
                        ' Drops the trailing comma: "'sw1',3," becomes "'sw1',3", which is
                        ' inserted as values('sw1',3) into the columns read from the header's
                        ' table.
                        strinsfld = Left(strinsfld, Len(strinsfld) - 1)
                        Call New OleDbCommand("insert into " & strTabName & "(" & strsqlstr & ") values(" & strinsfld & ")", con).ExecuteNonQuery()
                        strinsfld = ""
                        iinfo = 0
                    Else
                        ' Field values are matched to columns by position, not by the name before
                        ' the colon, so a section's lines must follow the table's current column
                        ' order.
                        strFields = Split(strTabRec, ":", 2)
                        strFields(0) = Trim(strFields(0))
                        strFields(1) = Trim(strFields(1))
                        ' tmpstrFields holds the .NET type name of each column in the current
                        ' table, indexed by the value's position within the record.
                        strval = configstr(strFields(1), tmpstrFields(iinfo))
                        strinsfld = strinsfld + strval + ","
                        iinfo = iinfo + 1
                    End If
                Else
                    ' Removes the first and last characters, so "<vlan_details_pmt>" becomes
                    ' "vlan_details_pmt"; the name must match an existing table or
                    ' functoret_tablename throws.
                    strTabName = Left(strTabRec, Len(strTabRec) - 1)
                    strTabName = Right(strTabName, Len(strTabName) - 1)
                    strTabName = functoret_tablename(strTabName)


                    dr = New OleDbCommand("select * from " & strTabName, con).ExecuteReader

                    dr.Read()
                    strsqlstr = ""
                    ReDim tmpstrFields(dr.FieldCount - 1)
                    For i = 0 To dr.FieldCount - 1
                        strsqlstr = strsqlstr & dr.GetName(i) & ","
                        tmpstrFields(i) = dr.GetFieldType(i).ToString
                    Next
                    strsqlstr = Left(strsqlstr, Len(strsqlstr) - 1)
                    iinfo = 0
                    ' The table is emptied as soon as its header is read, so a section with no
                    ' records leaves it empty.
                    Call New OleDbCommand("delete *  from " & strTabName, con).ExecuteNonQuery()
                    dr.Close()
                End If
            End If
        End While
        Finally
            ' Runs on success and on failure, including the exception for an unknown table, so the
            ' reader and the file handle are closed before the error reaches the caller.
            If dr IsNot Nothing Then dr.Close()
            FileClose(if1)
        End Try
        ' Each _temp table is replaced by a copy of its freshly loaded _pmt table, so working and
        ' committed state start out equal.
        Call New OleDbCommand("delete * from interface_details_temp ", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into interface_details_temp select * from interface_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_intdetails_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_intdetails_temp select * from poe_intdetails_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into poe_details_temp select * from poe_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_details_temp select * from vlan_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vlan_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vlan_interfacedet_temp select * from vlan_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_details_temp select * from stp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from stp_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into stp_interfacedet_temp select * from stp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_details_temp select * from vstp_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from vstp_interfacedet_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into vstp_interfacedet_temp select * from vstp_interfacedet_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from interface_holdtime_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("insert into interface_holdtime_temp select * from interface_holdtime_pmt", con).ExecuteNonQuery()
        ' Device is cleared and then refilled by fetchdevmodel_det from the devmodel_info rows
        ' just loaded.
        Call New OleDbCommand("delete * from Device", con).ExecuteNonQuery()
        fetchdevmodel_det()
    End Sub

    ''' <summary>
    ''' Looks up a user table whose name matches strtabname in the connection's schema, and returns
    ''' the stored name in square brackets. A name with no match raises ArgumentException, so only
    ''' names of existing tables are placed into the SQL built in load_tables1.
    ''' </summary>
    Private Function functoret_tablename(ByVal strtabname As String) As String
        Dim dt As System.Data.DataTable
        dt = con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, strtabname, "TABLE"})
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Throw New ArgumentException("Unknown table: " & strtabname)
        End If
        functoret_tablename = "[" & dt.Rows(0)("TABLE_NAME").ToString() & "]"
    End Function

    ''' <summary>
    ''' Replaces everything from the last dot on with ".tbl": "C:\labs\vlan1.jpg" gives
    ''' "C:\labs\vlan1.tbl". A path with no dot makes the length -1, and Mid throws.
    ''' </summary>
    Private Function functo_rettablefilepath(ByVal netdgmpath As String) As String
        Dim i As Integer
        i = InStrRev(netdgmpath, ".")
        functo_rettablefilepath = Mid(netdgmpath, 1, i - 1) + ".tbl"
    End Function

    ''' <summary>
    ''' Turns a value read from a .tbl file into an SQL literal for its column type. Strings are
    ''' quoted with any single quote doubled, so "it's" becomes 'it''s'. Int32 uses Val, which reads
    ''' the leading number, so "12ab" gives 12 and an empty string gives 0. Boolean and Decimal are
    ''' converted and then returned as text. Any other type returns Nothing, which adds nothing
    ''' between the commas in the values list.
    ''' </summary>
    Public Function configstr(ByVal fldval As String, ByVal fldtype As String) As String
        Select Case fldtype
            Case "System.String"
                configstr = "'" & Replace(fldval, "'", "''") & "'"
            Case "System.Int32"
                configstr = Val(fldval)
            Case "System.Boolean"
                configstr = CBool(fldval)
            Case "System.Decimal"
                configstr = CDec(fldval)

        End Select
    End Function
    Private Sub checkdevcoordinates()

    End Sub
    ''' <summary>
    ''' Rebuilds the Device table from devmodel_info: column 1 is the device name and column 2 the
    ''' model. Listed J-series and M-series models get category 1, "PC" gets 3 and listed EX models
    ''' get 2. Each row is inserted with the category as Dev_Index and the model text as Dev_Cat.
    ''' </summary>
    Public Sub fetchdevmodel_det()
        Dim dr As OleDbDataReader
        Dim strdev_model As String
        Dim inddev_cat As Integer
        Dim strdev_name As String
        Dim str As String
        Dim recdev_index As Integer
        Dim cmd As New OleDbCommand("select * from devmodel_info", con)
        dr = cmd.ExecuteReader
        Do While dr.Read()
            strdev_name = dr(1)
            strdev_model = dr(2)
            ' A model that matches no list keeps the category of the previous row, because
            ' inddev_cat is declared outside the loop; if the first row has such a model, its
            ' category is 0.
            If strdev_model = "J2320" Or
            strdev_model = "J2350" Or
             strdev_model = "J4350" Or
             strdev_model = "J6350" Or
                         strdev_model = "M7i" Or
                         strdev_model = "M10i" Then
                inddev_cat = 1
            ElseIf strdev_model = "PC" Then
                inddev_cat = 3
            ElseIf strdev_model = "EX2200-24T-4G" Or
                       strdev_model = "EX2200-24P-4G" Or
                       strdev_model = "EX3200-24T" Or
                       strdev_model = "EX3200-24P" Or
                       strdev_model = "EX8200-48T" Or
                       strdev_model = "EX8200-48T-ES" Or
                       strdev_model = "EX8200-48F" Or
                       strdev_model = "EX8200-48F-ES" Or
                       strdev_model = "EX8200-48PL" Or
                       strdev_model = "EX8200-48TL" Then
                inddev_cat = 2
            End If
            Dim cmdins As New OleDbCommand("insert into Device(Dev_Index,Dev_Cat,Device_Name) values(" & inddev_cat & ",?,?)", con)
            cmdins.Parameters.AddWithValue("@devcat", strdev_model & "")
            cmdins.Parameters.AddWithValue("@devname", strdev_name & "")
            cmdins.ExecuteNonQuery()
        Loop
        dr.Close()
    End Sub

    ''' <summary>
    ''' Seeds stp_details_temp with one row per dev_names row, copying column 0 into dev_num and
    ''' column 1 into dev_name; procto_loadlab calls it right after delete_tableentry has emptied
    ''' that table.
    ''' </summary>
    Public Sub insert_deviceinfo_tostptable()
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from dev_names", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            Dim cmdins As New OleDbCommand("insert into stp_details_temp(dev_num,dev_name)values(" & dr(0) & ",?)", con)
            cmdins.Parameters.AddWithValue("@devname", dr(1).ToString())
            cmdins.ExecuteNonQuery()
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Finds the Device row for user_device and copies its first two columns into dev_used_ind and
    ''' device_cat; with no match both keep their earlier values.
    ''' </summary>
    Public Sub fetch_deviceused_index()
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("@devname", user_device & "")
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            dev_used_ind = dr(0)
            device_cat = dr(1)
        End If
        dr.Close()
    End Sub

End Module
