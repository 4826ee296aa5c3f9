Imports System.Data.OleDb
Imports System.IO


Partial Module modswitchsim

    ''' <summary>
    ''' Exits early without a lab index or an export path. If the lab's row already has its column 6
    ''' flag set, only lab_reset is cleared and nothing is counted or written. Otherwise the lab is
    ''' marked attempted, completed or not, and the configuration files are written.
    ''' </summary>
    Public Sub save_labcompleted()

        Dim dr As OleDbDataReader
        Dim queryresult As OleDbCommand

        Dim lab_completed As Boolean
        Dim tot_confcount, suc_confcount As Integer
        Dim blnexists As Boolean

        If gintlabind = 0 Then Exit Sub
        If expfilepath = "" Then Exit Sub


        'check whether lab is already completed or not

        queryresult = New OleDb.OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, Connection)
        ' Only the first matching row is read. With no row, blnexists keeps its default False and
        ' the full save path runs.
        dr = queryresult.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            ' Read by ordinal position, so this depends on the column order of Lab_DemoExercises.
            blnexists = dr.Item(6)
        End If
        dr.Close()
        If blnexists = True Then
            queryresult = New OleDb.OleDbCommand("update Lab_DemoExercises set lab_reset=no where labind=?", Connection)
            queryresult.Parameters.AddWithValue("?", gintlabind)
            queryresult.ExecuteNonQuery()
            Exit Sub
        End If

        tot_confcount = 0
        suc_confcount = 0
        ' Total answer rows recorded for this lab, used as the denominator for completion.
        queryresult = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind, Connection)
        dr = queryresult.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            tot_confcount = dr.Item(0)
        End If
        dr.Close()
        ' Counts only the rows whose labsuccess is yes.
        queryresult = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", Connection)
        dr = queryresult.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            suc_confcount = dr.Item(0)
        End If
        dr.Close()

        lab_completed = False
        ' Completed only when there is at least one success and every answer succeeded. For
        ' example, 4 of 4 gives yes, 3 of 4 gives No, and 0 of 0 gives No because of the nonzero
        ' check.
        If suc_confcount <> 0 Then
            If tot_confcount = suc_confcount Then
                lab_completed = True
            End If
        End If

        If lab_completed = True Then
            queryresult = New OleDb.OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=yes where labind=" & gintlabind, Connection)
        Else
            queryresult = New OleDb.OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=No where labind=" & gintlabind, Connection)
        End If
        queryresult.ExecuteNonQuery()

        ' Runs whether or not the lab was completed, so every attempt leaves its files behind.
        save_labattempted_configurationfile()
    End Sub

    ''' <summary>
    ''' Derives both file names from the export path. For example, "C:\labs\net1.bmp" with lab 7
    ''' gives "net1_temp_7.con" and "net1_cdemo_7.txt". Split keeps only the text before the first
    ''' dot. With no backslash, InStrRev returns 0 and Mid takes the whole string.
    ''' </summary>
    Private Sub save_labattempted_configurationfile()
        Dim strfname As String, intfileind As Integer, fname1 As String, fname2 As String
        Dim ans() As String

        If expfilepath = "" Then Exit Sub
        Dim qresult As OleDbCommand

        intfileind = InStrRev(expfilepath, "\")
        strfname = Mid(expfilepath, intfileind + 1)
        ans = Split(strfname, ".")
        strfname = ans(0)
        fname2 = ans(0)
        strfname = strfname & "_temp_" & gintlabind & ".con"
        fname2 = fname2 & "_cdemo_" & gintlabind & ".txt"


        ' Stores only the bare .con file name, not its folder. OleDb binds parameters by position,
        ' so the parameter's name does not matter.
        qresult = New OleDb.OleDbCommand("update Lab_DemoExercises set lab_conf_filename=? where labind=" & gintlabind, Connection)
        qresult.Parameters.AddWithValue("@lab_conf_filename", strfname)
        qresult.ExecuteNonQuery()

        fname1 = gstrpath & "\user_conf\" & strfname
        If File.Exists(fname1) Then
            File.Delete(fname1)
        End If

        ' The writers emit their section headers in exactly this order, so any code that reads the
        ' file back depends on this sequence.
        Using sw As StreamWriter = File.CreateText(fname1)
            save_deviceinfotofile(sw)
            save_netdgmpath(sw)
            Saveriprouting_tblinfo(sw)
            save_networkdescription(sw)
            save_vlaninfotofile(sw)
            save_macaddtofile(sw)
            save_portsecuritytblinfo(sw)
            save_int_deviceinfotofile(sw)
            save_intdetinfotofile(sw)
            save_spanningtree_switchmacadd_tofile(sw)
            save_imagecoordinatestofile(sw)
            sw.Close()
        End Using

        ' The console answers go to a separate file, written after the .con file has been closed.
        save_userconsolecommandsdetails(fname2)
    End Sub

    ''' <summary>
    ''' Rebuilds the shared strtmpuserconsolecommands from this lab's user-answered console rows.
    ''' Each line is column 3, then column 2, then column 1. For example, "S1#", "" and "enable"
    ''' give "S1#enable". The result is then written to the given file under user_conf.
    ''' </summary>
    Private Sub save_userconsolecommandsdetails(ByVal strfilename As String)
        ' Cleared first so the shared string holds only this call's commands.
        strtmpuserconsolecommands = ""

        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim strcmd As String, cmdprompt As String
        Dim newcmd As String, fname As String


        fname = gstrpath & "\user_conf\" & strfilename

        qresult = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=yes", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            strcmd = dr.Item(1)
            cmdprompt = dr.Item(3)
            newcmd = dr.Item(2)
            strcmd = cmdprompt + newcmd + strcmd
            strtmpuserconsolecommands = strtmpuserconsolecommands + strcmd + vbCrLf
        End While
        dr.Close()

        Dim anInt As Integer = FreeFile()
        ' OpenMode.Output creates the file or truncates an existing one.
        FileOpen(anInt, fname, OpenMode.Output)
        ' PrintLine appends its own line end after the string's trailing CRLF, so the file ends
        ' with an empty line.
        PrintLine(anInt, strtmpuserconsolecommands)
        FileClose(anInt)

    End Sub

    ''' <summary>
    ''' Uses the dump format shared by the other table writers: a header line, then one line per
    ''' column value, then "EOR" closing each row. A table with no rows produces only the header.
    ''' </summary>
    Private Sub save_intdetinfotofile(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer, j As Integer
        Dim str1 As String

        sw.WriteLine("intdet")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  int_det ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            ' Read from the reader rather than fixed, so every column of int_det is written even
            ' if the schema changes.
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                ' DBNull becomes an empty line, so each record always has exactly FieldCount lines
                ' before its EOR.
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps int_device under the "intdevice" header in the same header, value-per-line and EOR
    ''' format.
    ''' </summary>
    Private Sub save_int_deviceinfotofile(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer, j As Integer
        Dim str1 As String

        sw.WriteLine("intdevice")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  int_device ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps port_security under "&lt;port security&gt;" in the same per-row EOR format.
    ''' </summary>
    Private Sub save_portsecuritytblinfo(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer, j As Integer
        Dim str1 As String

        sw.WriteLine("<port security>")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  port_security ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps mac_addr under "&lt;mac information&gt;" in the same format.
    ''' </summary>
    Private Sub save_macaddtofile(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer, j As Integer
        Dim str1 As String

        sw.WriteLine("<mac information>")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  mac_addr ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps vlan_info under "&lt;vlan information&gt;" in the same format.
    ''' </summary>
    Private Sub save_vlaninfotofile(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim str1 As String = "", i As Integer, j As Integer

        sw.WriteLine("<vlan information>")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  vlan_info ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Writes net_des verbatim, so a multi-line description spans several lines after the header.
    ''' network_desfromfile later reads those lines back trimmed.
    ''' </summary>
    Private Sub save_networkdescription(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("<description>")
        sw.WriteLine(net_des)

    End Sub
    ''' <summary>
    ''' Writes one block per joined device and IP row, ordered by rip_index. The first two columns
    ''' are wrapped in angle brackets and the rest are written raw, with no EOR, so the bracketed
    ''' lines mark where each record starts.
    ''' </summary>
    Private Sub Saveriprouting_tblinfo(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim str1 As String
        Dim i As Integer, j As Integer

        sw.WriteLine("<routing information>")
        qresult = New OleDb.OleDbCommand("SELECT * FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] order by [" & swiptbl & "].[rip_index] ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            ' Unlike the later columns, the first two are not checked for DBNull.
            str1 = dr.Item(0)

            'adding the device index and corresponding ip index

            str1 = "<" + str1 + ">"
            sw.WriteLine(str1)

            str1 = dr.Item(1)
            str1 = "<" + str1 + ">"
            sw.WriteLine(str1)

            For i = 2 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Writes a single line: the "netpath:" prefix followed by ndgmpath.
    ''' </summary>
    Private Sub save_netdgmpath(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("netpath:" & ndgmpath)
    End Sub
    ''' <summary>
    ''' Writes one block per device column of the variables table. Each block is "&lt;device table
    ''' column 1&gt;", then "[column name]", then one "variable:value" line per row. For
    ''' "switchvariables", columns 1 to count-1 are used: Config_Variable, S1 and S2 give count 3,
    ''' so j takes 1 and 2. For other tables, every second column from 2 is used.
    ''' </summary>
    Private Sub save_deviceinfotofile(ByVal sw As System.IO.StreamWriter)
        Dim i As Integer, j As Integer
        Dim str1 As String, strnam As String = ""
        Dim strcolname As String
        Dim dr1, dr2 As OleDbDataReader
        Dim queryresult As OleDbCommand

        i = functo_retfieldcntfrom_routervariablestable()
        j = 1
        If swvblestbl = "switchvariables" Then
            For j = 1 To i - 1
                ' The table is opened first only to take column j's name, then reopened to stream
                ' its rows.
                queryresult = New OleDb.OleDbCommand("select * from " & swvblestbl & "", Connection)
                dr1 = queryresult.ExecuteReader
                dr1.Read()
                strcolname = dr1.GetName(j)

                queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ? ", Connection)
                queryresult.Parameters.AddWithValue("@Device_Name", strcolname)
                dr2 = queryresult.ExecuteReader
                If dr2.HasRows Then
                    dr2.Read()
                    strnam = dr2.Item(1)
                Else
                    ' Here an unmatched column name produces "<>".
                    strnam = ""
                End If
                dr2.Close()

                str1 = "<" & strnam & ">"
                sw.WriteLine(str1)

                str1 = "[" & dr1.GetName(j) & "]"
                sw.WriteLine(str1)
                dr1.Close()
                queryresult = New OleDb.OleDbCommand("select * from " & swvblestbl & "", Connection)

                dr1 = queryresult.ExecuteReader
                While dr1.Read
                    str1 = dr1.Item(0) & ":" & dr1.Item(j)
                    sw.WriteLine(str1)

                End While
                dr1.Close()
            Next

        Else
            For j = 2 To i Step 2

                queryresult = New OleDb.OleDbCommand("select * from " & swvblestbl & "", Connection)
                dr1 = queryresult.ExecuteReader
                dr1.Read()
                strcolname = dr1.GetName(j)

                queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ? ", Connection)
                queryresult.Parameters.AddWithValue("@Device_Name", strcolname)
                dr2 = queryresult.ExecuteReader
                ' In this branch strnam is not reset, so an unmatched column reuses the previous
                ' device's name, or an empty one on the first pass.
                If dr2.HasRows Then
                    dr2.Read()
                    strnam = dr2.Item(1)
                End If
                dr2.Close()

                str1 = "<" & strnam & ">"
                sw.WriteLine(str1)

                str1 = "[" & dr1.GetName(j) & "]"
                sw.WriteLine(str1)
                dr1.Close()
                queryresult = New OleDb.OleDbCommand("select * from " & swvblestbl & "", Connection)

                dr1 = queryresult.ExecuteReader
                While dr1.Read
                    str1 = dr1.Item(0) & ":" & dr1.Item(j)
                    sw.WriteLine(str1)

                End While
                dr1.Close()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns the column count of the variables table, including Config_Variable. Callers use it
    ''' as the loop bound.
    ''' </summary>
    Private Function functo_retfieldcntfrom_routervariablestable() As Integer
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer

        qresult = New OleDb.OleDbCommand("select * from " & swvblestbl & "", Connection)
        dr = qresult.ExecuteReader
        dr.Read()
        i = dr.FieldCount
        dr.Close()
        functo_retfieldcntfrom_routervariablestable = i
    End Function
    ''' <summary>
    ''' The only content of this section is the export path itself.
    ''' </summary>
    Private Sub save_imagecoordinatestofile(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("image_coordinates")
        sw.WriteLine(expfilepath)
    End Sub

    ''' <summary>
    ''' Dumps switch_macaddr under "STP-Switchmac" in the same per-row EOR format.
    ''' </summary>
    Private Sub save_spanningtree_switchmacadd_tofile(ByVal sw As System.IO.StreamWriter)
        Dim dr As OleDbDataReader
        Dim qresult As OleDbCommand
        Dim i As Integer, j As Integer
        Dim str1 As String

        sw.WriteLine("STP-Switchmac")
        qresult = New OleDb.OleDbCommand("SELECT * FROM  switch_macaddr ", Connection)
        dr = qresult.ExecuteReader
        While dr.Read
            j = dr.FieldCount()
            i = 0
            For i = 0 To j - 1
                str1 = ""
                str1 = IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))
                sw.WriteLine(str1)
            Next i
            sw.WriteLine("EOR")

        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Takes the hostname row of the variables table. Column 1's value becomes device and prevdev,
    ''' and column 1's name becomes deviceused. That name is then looked up in the device table for
    ''' its category index and device_cat. Category 3 gets ":" as the prompt and anything else gets
    ''' "&gt;". For example, hostname S1 of category 2 gives prompt1 "S1&gt;".
    ''' </summary>
    Private Sub fetchthedevusedandind()

        Dim dr1 As OleDbDataReader
        Dim queryresult As OleDbCommand

        queryresult = New OleDb.OleDbCommand("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname'  ", Connection)
        dr1 = queryresult.ExecuteReader
        dr1.Read()
        ' Assumes the first device column is column 1, with Config_Variable in column 0 as
        ' delete_tblentry creates it.
        device = dr1.Item(1)
        prevdev = device
        deviceused = dr1.GetName(1)
        dr1.Close()


        queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
        queryresult.Parameters.AddWithValue("@Device_Name", deviceused)
        dr1 = queryresult.ExecuteReader
        ' With no device row, dev_used_ind and device_cat keep their earlier values, which then
        ' decide the prompt.
        If dr1.HasRows Then
            dr1.Read()
            dev_used_ind = dr1.Item(0)
            device_cat = dr1(1)
        End If
        dr1.Close()

        'check whether pc or lap or printer
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device + prompt
        Else
            prompt = ">"
            prompt1 = device + prompt
        End If


    End Sub
    ''' <summary>
    ''' These fixed names are concatenated into SQL throughout the module, so this must run before
    ''' any of those queries. SwitchDeviceTable and DeviceTable both name switch_dev.
    ''' </summary>
    Private Sub assign_tblnametovariable()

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
    ''' Empties the simulator tables and rebuilds the variables table. Running it requires
    ''' swvblestbl to be set already.
    ''' </summary>
    Private Sub delete_tblentry()
        Dim queryresult As OleDbCommand

        queryresult = New OleDb.OleDbCommand("DELETE * from device", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("DELETE * from vlan_info", Connection)
        queryresult.ExecuteNonQuery()


        queryresult = New OleDb.OleDbCommand("DELETE * from mac_addr", Connection)
        queryresult.ExecuteNonQuery()


        queryresult = New OleDb.OleDbCommand("DELETE * from port_security", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("DELETE * from int_device", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("DELETE * from int_det", Connection)
        queryresult.ExecuteNonQuery()


        queryresult = New OleDb.OleDbCommand("DELETE * from eth_iplist", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("delete * from stp_info", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("delete * from stp_portinfo", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("delete * from pvst_info", Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("DELETE * from sw_riplist", Connection)
        queryresult.ExecuteNonQuery()

        ' Drop and recreate removes every device column, not just the rows, leaving only
        ' Config_Variable.
        queryresult = New OleDb.OleDbCommand("DROP TABLE " & swvblestbl, Connection)
        queryresult.ExecuteNonQuery()
        queryresult = New OleDb.OleDbCommand("CREATE TABLE " & swvblestbl & " (Config_Variable TEXT)", Connection)
        queryresult.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Skips lines until "&lt;description&gt;", then collects trimmed lines until one of the stop
    ''' markers or end of file, each followed by CRLF. A missing file or a missing header leaves
    ''' net_des empty. Trimming drops any indentation from the saved description.
    ''' </summary>
    Private Sub network_desfromfile(ByVal fname As String)
        Dim fstrm_netdes As FileStream
        Dim sr_netdes As StreamReader
        Dim strreadline As String



        net_des = ""

        strreadline = ""
        If File.Exists(fname) Then
            fstrm_netdes = New FileStream(fname, FileMode.Open, FileAccess.Read)
            sr_netdes = New StreamReader(fstrm_netdes)

            While sr_netdes.Peek <> -1
                strreadline = sr_netdes.ReadLine
                strreadline = Trim(strreadline)
                If strreadline = "<description>" Then Exit While
            End While
            While sr_netdes.Peek <> -1
                strreadline = sr_netdes.ReadLine
                strreadline = Trim(strreadline)
                If strreadline = "<switchmacaddress>" Or strreadline = "<subint information>" Or strreadline = "<bgp information>" Then Exit While
                net_des = net_des & strreadline & vbCrLf
            End While

            ' Closing the reader also closes the FileStream beneath it.
            sr_netdes.Close()
        End If



    End Sub

    ''' <summary>
    ''' Acts only on "switchvariables". It drops every column after column 0, then empties the
    ''' device, IP and frame tables. For example, columns Config_Variable, S1 and S2 give colcount
    ''' 3, and the array holds S1 and S2 at indices 0 and 1.
    ''' </summary>
    Public Sub delcolumn()

        Dim queryresult As OleDbCommand
        Dim colcount As Integer
        Dim i As Integer
        Dim strfieldarr() As String
        Dim dr As OleDbDataReader

        If swvblestbl <> "switchvariables" Then Exit Sub

        queryresult = New OleDb.OleDbCommand("select * from " & swvblestbl, Connection)
        dr = queryresult.ExecuteReader
        colcount = dr.FieldCount
        ' With only Config_Variable present, nothing is dropped, but the tables below are still
        ' emptied.
        If colcount > 1 Then
            ReDim strfieldarr(colcount - 2)
            For i = 1 To colcount - 1
                strfieldarr(i - 1) = dr.GetName(i)
            Next
            ' The column names are copied out and the reader closed before the table it reads is
            ' altered.
            dr.Close()

            For i = 0 To UBound(strfieldarr)
                queryresult = New OleDb.OleDbCommand("ALTER TABLE " & swvblestbl & " DROP COLUMN " & strfieldarr(i), Connection)
                queryresult.ExecuteNonQuery()
            Next i
        End If
        dr.Close()

        'delete records from the tables

        queryresult = New OleDb.OleDbCommand("DELETE * from " & SwitchDeviceTable, Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand("DELETE * from " & swiptbl, Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand(" DELETE * from " & frdevtble, Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand(" DELETE * from " & friptble, Connection)
        queryresult.ExecuteNonQuery()

        queryresult = New OleDb.OleDbCommand(" DELETE * from " & frmaptble, Connection)
        queryresult.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' For each device whose name maps to category 3, marks its IP rows int_status yes and its
    ''' int_det rows shutdown 'up'. The device row's column 0 is used as the ref key.
    ''' </summary>
    Public Sub setpc_interfacestate()
        Dim dr, dr1 As OleDbDataReader
        Dim strdevname As String
        Dim queryresult As OleDbCommand
        Dim devind As Integer
        Dim refind As Integer

        queryresult = New OleDb.OleDbCommand("select * from " & SwitchDeviceTable & " ", Connection)


        dr = queryresult.ExecuteReader

        While dr.Read()
            strdevname = dr.Item(1)
            queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            queryresult.Parameters.AddWithValue("@Device_Name", strdevname)
            dr1 = queryresult.ExecuteReader
            If dr1.HasRows Then
                dr1.Read()
                devind = dr1.Item(0)
                If devind = 3 Then ' pc,laptop or printer
                    refind = dr.Item(0)
                    queryresult = New OleDb.OleDbCommand("UPDATE " & swiptbl & " SET  int_status = yes where ref = " & refind, Connection)
                    queryresult.ExecuteNonQuery()
                    queryresult = New OleDb.OleDbCommand("UPDATE int_det SET  shutdown = 'up' where ref = " & refind, Connection)
                    queryresult.ExecuteNonQuery()
                End If
            End If
            dr1.Close()
        End While

        dr.Close()

    End Sub
    ''' <summary>
    ''' For each int_device row whose device is category 2 or 3, deletes that interface's rows from
    ''' int_device and int_det and the matching frame rows. Column 0 is the key in every case.
    ''' </summary>
    Public Sub removeswpc_frominterfacetbl()

        Dim dr, dr1 As OleDbDataReader
        Dim strdevname As String
        Dim queryresult As OleDbCommand
        Dim devind As Integer
        Dim refind As Integer

        queryresult = New OleDb.OleDbCommand("select * from int_device", Connection)

        dr = queryresult.ExecuteReader

        While dr.Read()

            strdevname = dr.Item(1)
            queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            queryresult.Parameters.AddWithValue("@Device_Name", strdevname)
            dr1 = queryresult.ExecuteReader
            If dr1.HasRows Then
                dr1.Read()
                devind = dr1.Item(0)
                If devind = 2 Or devind = 3 Then ' switch or pc,laptop or printer

                    refind = dr.Item(0)
                    queryresult = New OleDb.OleDbCommand("DELETE * from int_device where int_index = " & refind, Connection)
                    queryresult.ExecuteNonQuery()

                    queryresult = New OleDb.OleDbCommand("DELETE * from int_det where ref = " & refind, Connection)
                    queryresult.ExecuteNonQuery()

                    queryresult = New OleDb.OleDbCommand("DELETE * from " & frdevtble & " where dev_no = " & refind, Connection)
                    queryresult.ExecuteNonQuery()

                    queryresult = New OleDb.OleDbCommand("DELETE * from " & friptble & " where ref = " & refind, Connection)
                    queryresult.ExecuteNonQuery()

                End If
            End If
            dr1.Close()
        End While

        dr.Close()

    End Sub
    ''' <summary>
    ''' Joins devices to their IP rows and passes address and mask to ip_router_populate_new. Only
    ''' rows whose device is category 1 and whose interface name contains "ethernet", in any case,
    ''' are passed on.
    ''' </summary>
    Public Sub load_ethiplistinfo()
        Dim dev_name, int_name As String
        Dim queryresult As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim dev_type As Integer
        Dim ipadd, subnet As String

        queryresult = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] ,[" & swiptbl & "].[mask],[" & swiptbl & "].[int_name]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        dr = queryresult.ExecuteReader
        While dr.Read()
            dev_name = dr.Item(0)
            int_name = dr.Item(3)
            ipadd = dr.Item(1)
            subnet = dr.Item(2)

            queryresult = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            queryresult.Parameters.AddWithValue("@Device_Name", dev_name)
            dr1 = queryresult.ExecuteReader
            ' dev_type is not reset per row, so an unmatched name reuses the previous row's
            ' category, or 0 on the first row.
            If dr1.HasRows Then
                dr1.Read()
                dev_type = dr1.Item(0)
            End If
            dr1.Close()
            ' Jumping to a1 skips the rest of the loop body, so only the matching rows reach
            ' ip_router_populate_new.
            If dev_type <> 1 Then GoTo a1 ' if the device is a router
            If Not (InStr(1, int_name, "ethernet", vbTextCompare) <> 0 Or InStr(1, int_name, "fastethernet", vbTextCompare) <> 0) Then GoTo a1

            ip_router_populate_new(ipadd, subnet)

a1:
        End While
        dr.Close()

    End Sub

End Module
