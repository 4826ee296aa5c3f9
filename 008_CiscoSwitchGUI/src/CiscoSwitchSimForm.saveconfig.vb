' Saves the simulated switch network to a text configuration file, and dispatches clicks on the
' device-task tree either to the forms that open each task or to save, load and export-open
' routines. The save path asks for a .con file name, then hands one StreamWriter to a fixed series
' of writers; each one emits a header line and then dumps a database table or a shared field, so
' the call order fixes the section order in the file. Most table dumps write one line per column
' and close each row with "EOR". All queries run on the shared connection con, and several table
' names come from shared variables such as swvblestbl and swdevtbl.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

#Region "config"

    ''' <summary>
    ''' Every click first trims the node text and runs the two fetch routines, even for entries that
    ''' then return at once. The text must match one of the entries exactly after trimming; any
    ''' other node does nothing more.
    ''' </summary>
    Private Sub trdevconf_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trdevconf.NodeMouseClick
        Dim devicetasksnames As String
        Dim sourcedev As String = ""
        Dim strquery As String
        devicetasksnames = e.Node.Text
        devicetasksnames = Trim(devicetasksnames)

        ' Both fetch calls run before the task is chosen, so the device name and index are
        ' refreshed even when the chosen entry opens nothing.
        fetchhostnameforthe_device()
        fetchdeviceindexfromtable()
        If devicetasksnames = "Interface and Connections" Then

            ' Show is modeless and returns at once, so setting blnisfrunning and disabling the
            ' tree and the configure button is what stops a second task from being started from
            ' this tree while the form is open. The same three steps come before every form opened
            ' below.
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frm1 As New frminterfacesandconnections

            frm1.Show()

        ElseIf devicetasksnames = "Static Routing" Then

            ' This entry returns without opening anything, as do the other entries whose only
            ' statement is Exit Sub.
            Exit Sub

        ElseIf devicetasksnames = "Dynamic Routing" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmdyn As New frmdynamicrouting
            frmdyn.Show()

        ElseIf devicetasksnames = "Ping and Traceroute" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmping As New frmtestconnectivity
            frmping.Show()

        ElseIf devicetasksnames = "IOS show commands" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmiosshow As New frmiosshowcommands
            frmiosshow.Show()

        ElseIf devicetasksnames = "Router/Switch Options" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmoptions As New frmadditionaltask
            frmoptions.Show()

        ElseIf devicetasksnames = "User Accounts/View" Then

            Exit Sub

        ElseIf devicetasksnames = "VTY" Then

            Exit Sub

        ElseIf devicetasksnames = "DHCP Pools" Then

            Exit Sub

        ElseIf devicetasksnames = "DHCP Bindings" Then

            Exit Sub

        ElseIf devicetasksnames = "Save Running config to PC" Then

            ' query_rec and prompt are shared fields set before multicmdlevelcheck2 runs, so they
            ' must be assigned first. The message box is shown whatever the two calls did.
            query_rec = "copy running-config startup-config"
            prompt = "#"
            multicmdlevelcheck2()
            checkfor_useranswers("copy running-config startup-config")
            MsgBox("Configuration has been saved to NVRAM", MsgBoxStyle.OkOnly, "CYDEVEX")

            Exit Sub
        ElseIf devicetasksnames = "ACL Editor" Then

            Exit Sub

        ElseIf devicetasksnames = "MPLS" Then

            Exit Sub

        ElseIf devicetasksnames = "Default Routing" Then

            Exit Sub

        ElseIf devicetasksnames = "Frame-Relay Configuration" Then

            Exit Sub

        ElseIf devicetasksnames = "Save Configuration" Then

            ' Writes the whole network to a .con file chosen by the user.
            procto_saveconfig()

        ElseIf devicetasksnames = "Load Configuration" Then

            procto_loadconfig()

        ElseIf devicetasksnames = "Basic NAT" Then

            Exit Sub

        ElseIf devicetasksnames = "Switch Fundamentals" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmswitch As New frmswitchfundamentals
            frmswitch.Show()

        ElseIf devicetasksnames = "STP" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmstp As New frmstpconfiguration
            frmstp.Show()

        ElseIf devicetasksnames = "VLAN Database" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmvlan As New frmvlanconfiguration
            frmvlan.Show()

        ElseIf devicetasksnames = "PVSTP" Then

            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False

            Dim frmvstp As New frmvstpconfiguration
            frmvstp.Show()

        ElseIf devicetasksnames = "Route Redistribution" Then

            Exit Sub

        ElseIf devicetasksnames = "Open Exported File" Then

            ' Picks an .exp file and rebuilds the tables and forms state from it.
            procto_expfilename()

        ElseIf devicetasksnames = "IPV6 Configuration" Then

            Exit Sub

        ElseIf devicetasksnames = "RIP" Then

            Exit Sub

        ElseIf devicetasksnames = "EIGRP" Then

            Exit Sub

        ElseIf devicetasksnames = "OSPF" Then

            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Runs the load of an exported file as a fixed sequence of steps, advancing the progress bar
    ''' by 10 after most of them. The bar runs from 0 to 300; pgvalue starts at 10 and gets 19
    ''' increments, so it ends at 200 before the bar is hidden. If the dialog is cancelled the name
    ''' is empty, the method exits early, the bar is never shown, and gblnopenexp is left unchanged.
    ''' </summary>
    Private Sub procto_expfilename()
        Dim exported_filename As String = ""
        Dim pgvalue As Integer = 10
        exported_filename = fetch_exported_filename()
        If exported_filename <> "" Then
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 300
            ProgressBar1.Value = pgvalue
            ' current_configfile is assigned before any table step runs, and the tables are named,
            ' cleared and refilled before openfile reads the chosen file.
            current_configfile = exported_filename
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            assigntblnameto_variable()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue

            clearthetable_entries()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            insertinto_routervariablestable()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            delcolumn()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue

            ' The same path is passed again to subint_fromfile further down, so the file is read
            ' twice during one load.
            openfile(exported_filename)
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            device_id_populate()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            subint_fromfile(exported_filename)
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue

            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            fetchthedevusedandind()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            rempcswitchfrom_inttbl()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue
            add_sw_riplist()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue

            addbgp_iptableinfo()
            pgvalue = pgvalue + 10
            ProgressBar1.Value = pgvalue

            ' After the load, these shared output fields are put back to their starting values,
            ' including response set to "nill".
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
            exported_filename = ""

        Else

            Exit Sub

        End If

        ' Reached only when a file was chosen, since the cancel branch leaves through Exit Sub.
        gblnopenexp = True

        ProgressBar1.Visible = False
    End Sub
    Private Sub addbgp_iptableinfo()

    End Sub

    ''' <summary>
    ''' Returns the full path picked in the open dialog, or an empty string when the dialog is not
    ''' closed with OK. procto_expfilename relies on that empty string to skip the load.
    ''' </summary>
    Private Function fetch_exported_filename() As String
        Dim OpenFileDialog1 As New OpenFileDialog       'Open saved file
        Dim ErrMsg As String
        Dim saved_file As String = ""
        OpenFileDialog1.Title = "Open Exported File"
        OpenFileDialog1.Filter = "Exported files (*.exp)|*.exp"
        OpenFileDialog1.DefaultExt = ".exp"
        ' The dialog starts in the user_guiconf folder under gstrpath, the same folder the save
        ' dialog uses.
        OpenFileDialog1.InitialDirectory = gstrpath & "\" & "user_guiconf\"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            saved_file = OpenFileDialog1.FileName
        End If

        fetch_exported_filename = saved_file
    End Function

    ''' <summary>
    ''' Nothing is written unless the dialog returns OK and OpenFile gives a stream. The writer
    ''' calls below share one StreamWriter, and their order is the order of sections in the saved
    ''' file.
    ''' </summary>
    Private Sub procto_saveconfig()
        Dim s As System.IO.Stream
        Dim saveFileDialog1 As New SaveFileDialog

        Dim ErrMsg As String

        saveFileDialog1.Title = "Save Config As"
        saveFileDialog1.Filter = "conf files (*.con)|*.con"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.InitialDirectory = gstrpath & "\" & "user_guiconf\"
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then

            s = saveFileDialog1.OpenFile()
            If (s IsNot Nothing) Then
                Using sw As StreamWriter = New StreamWriter(s)

                    ' Device variable columns come first, then the diagram path, routing rows,
                    ' description, VLAN, MAC, port-security, interface tables, switch MAC rows for
                    ' STP, and image coordinates last.
                    save_deviceinfotofile(sw) 'save device type
                    save_netdgmpath(sw)
                    Saveriprouting_tblinfo(sw) 'rip infomation
                    save_networkdescription(sw) 'save the network description
                    save_vlaninfotofile(sw)
                    save_macaddtofile(sw) 'mac Address info and port security tbls
                    save_portsecuritytblinfo(sw)
                    save_int_deviceinfotofile(sw)
                    save_intdetinfotofile(sw)
                    save_spanningtree_switchmacadd_tofile(sw)
                    save_imagecoordinatestofile(sw)
                    ' Closing the StreamWriter also closes the stream it wraps; the Using block
                    ' then disposes the writer when the block ends.
                    sw.Close()
                    s.Close()

                End Using

                MsgBox("Configuration saved")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the "STP-Switchmac" header and then every row of switch_macaddr, one column value per
    ''' line in column order, with "EOR" after each row. A null column is written as an empty line,
    ''' so every row takes FieldCount lines plus the marker.
    ''' </summary>
    Private Sub save_spanningtree_switchmacadd_tofile(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("STP-Switchmac")
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        mycommand1 = New OleDbCommand("SELECT * FROM  switch_macaddr ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                ' IIf evaluates both branches, but reading reader(i) on a null column only returns
                ' DBNull, so the null check decides which value is written.
                tmp = IIf(IsDBNull(reader(i)), "", reader(i))
                sw.WriteLine(tmp)
            Next
            sw.WriteLine("EOR")
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Returns the number of columns in the table named by swvblestbl, including its first column.
    ''' FieldCount comes from the result schema, so the count is returned whether or not the table
    ''' has rows.
    ''' </summary>
    Private Function functo_retfieldcntfrom_routervariablestable() As Integer
        Dim z As Integer
        Dim mycommand As OleDbCommand
        Dim Myreader As OleDbDataReader
        mycommand = New OleDbCommand("select * from " & swvblestbl & "", con)
        Myreader = mycommand.ExecuteReader()

        Myreader.Read()
        z = Myreader.FieldCount()
        Myreader.Close()

        functo_retfieldcntfrom_routervariablestable = z
    End Function
    ''' <summary>
    ''' Writes one block per device column of the variables table: "&lt;device id&gt;", then
    ''' "[column name]", then one "name:value" line per row, pairing the first column with that
    ''' device's column. For switchvariables every column from index 1 is written; for any other
    ''' table only the even indexes from 2 are used.
    ''' </summary>
    Private Sub save_deviceinfotofile(ByVal sw As System.IO.StreamWriter)
        Dim z, i As Integer
        Dim device_id, tmpstr1, tmpstr2 As String
        Dim mycommand1, mycommand2 As OleDbCommand
        Dim reader1, reader2 As OleDbDataReader
        device_id = ""
        ' z counts the first column too, so with columns var, sw1, sw2 z is 3 and the switch
        ' branch loops over i = 1 and 2.
        z = functo_retfieldcntfrom_routervariablestable()
        i = 1
        If swvblestbl = "switchvariables" Then
            For i = 1 To z - 1
                ' This first reader is opened only to get the column name at index i.
                mycommand1 = New OleDbCommand("select * from " & swvblestbl & "", con)
                reader1 = mycommand1.ExecuteReader()
                reader1.Read()

                tmpstr1 = reader1.GetName(i)
                ' The column name is looked up as a device name, and the second field of the
                ' matching device row becomes the id written in angle brackets.
                mycommand2 = New OleDbCommand("select * from device where Device_Name = ? ", con)
                mycommand2.Parameters.AddWithValue("@Device_Name", tmpstr1)
                reader2 = mycommand2.ExecuteReader()
                ' When no device row has this column's name, device_id is empty for this column.
                If reader2.HasRows Then
                    reader2.Read()
                    device_id = reader2.Item(1)
                Else
                    device_id = ""
                End If
                reader2.Close()
                tmpstr2 = "<" & device_id & ">"
                sw.WriteLine(tmpstr2)
                tmpstr2 = "[" & reader1.GetName(i) & "]"
                sw.WriteLine(tmpstr2)
                ' The reader is closed and the query run again so the row loop starts from the
                ' first row; a data reader only moves forward and one row was already consumed by
                ' the Read above.
                reader1.Close()
                mycommand1 = New OleDbCommand("select * from " & swvblestbl & "", con)
                reader1 = mycommand1.ExecuteReader()

                Do While reader1.Read()
                    ' Each row gives a line such as "hostname:SW1", taking the value of the first
                    ' column and the value of column i from the same row.
                    tmpstr2 = reader1(0) & ":" & reader1(i)
                    sw.WriteLine(tmpstr2)
                Loop
                reader1.Close()
            Next i
        Else

            ' Only even column indexes are visited here; with z = 5 the loop handles columns 2 and
            ' 4.
            For i = 2 To z Step 2
                mycommand1 = New OleDbCommand("select * from " & swvblestbl & "", con)
                reader1 = mycommand1.ExecuteReader()
                reader1.Read()

                tmpstr1 = reader1.GetName(i)
                mycommand2 = New OleDbCommand("select * from device where Device_Name = ? ", con)
                mycommand2.Parameters.AddWithValue("@Device_Name", tmpstr1)
                reader2 = mycommand2.ExecuteReader()
                ' Unlike the switch branch, device_id is not reset when no device matches, so such
                ' a column is written with the id found for the previous column.
                If reader2.HasRows Then
                    reader2.Read()
                    device_id = reader2.Item(1)
                End If
                reader2.Close()
                tmpstr2 = "<" & device_id & ">"
                sw.WriteLine(tmpstr2)
                tmpstr2 = "[" & reader1.GetName(i) & "]"
                sw.WriteLine(tmpstr2)
                reader1.Close()
                mycommand1 = New OleDbCommand("select * from " & swvblestbl & "", con)
                reader1 = mycommand1.ExecuteReader()

                Do While reader1.Read()
                    tmpstr2 = reader1(0) & ":" & reader1(i)
                    sw.WriteLine(tmpstr2)
                Loop
                reader1.Close()
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Writes the diagram path as a single "netpath:" line with ndgmpath appended.
    ''' </summary>
    Private Sub save_netdgmpath(ByVal sw As System.IO.StreamWriter)

        sw.WriteLine("netpath:" & ndgmpath)

    End Sub
#Region "routing tables"
    ''' <summary>
    ''' Joins the device table named by swdevtbl to the IP table named by swiptbl on dev_no = ref
    ''' and writes the rows in rip_index order. Each row gives its first two columns wrapped in
    ''' angle brackets, then every remaining column on its own line, with null or empty values as
    ''' blank lines.
    ''' </summary>
    Private Sub Saveriprouting_tblinfo(ByVal sw As System.IO.StreamWriter)
        Dim ll As String
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<routing information>")
        mycommand1 = New OleDbCommand("SELECT * FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref] order by [" & swiptbl & "].[rip_index] ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            tmp = reader(0)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            tmp = reader(1)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            ' No "EOR" line is written here, so each row is exactly FieldCount lines long; for
            ' example, 12 columns give 2 bracketed lines and 10 plain ones.
            For i = 2 To y - 1
                tmp = ""
                ' The CStr of the IIf result turns both null and empty values into "", so either
                ' case leaves tmp blank.
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)
            Next

        End While

        reader.Close()

    End Sub
    ''' <summary>
    ''' Same layout as the RIP writer, but under an "&lt;ospf information&gt;" header and with the
    ''' columns listed explicitly, so the file order follows this select list rather than the table
    ''' layout. Rows come in osip_index order from the join on dev_no = ref.
    ''' </summary>
    Private Sub saveospfrouting_tblinfo(ByVal sw As System.IO.StreamWriter)
        Dim ll As String
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<ospf information>")
        mycommand1 = New OleDbCommand("select [" & osdevtble & "].[dev_no],[" & osdevtble & "].[dev_name],[" & osiptbl & "].[nw_protocol],[" & osiptbl & "].[nwnum],[" & osiptbl & "].[int_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[mask],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hopmask],[" & osiptbl & "].[metric],[" & osiptbl & "].[int_status], [" & osiptbl & "].[ref],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[osip_index],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[nat_outside_int],[" & osiptbl & "].[in_acl_num],[" & osiptbl & "].[out_acl_num],[" & osiptbl & "].[nat_inside_int] from " & osdevtble & " inner join " & osiptbl & " on [" & osdevtble & "].[dev_no] = [" & osiptbl & "].[ref] order by [" & osiptbl & "].[osip_index] ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            tmp = reader(0)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            tmp = reader(1)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            For i = 2 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)
            Next

        End While

        reader.Close()

    End Sub
    ''' <summary>
    ''' Same layout as the RIP writer, for the tables named by eidevtble and eiiptbl, joined on
    ''' dev_no = ref and ordered by eiip_index, under an "&lt;eigrp information&gt;" header.
    ''' </summary>
    Private Sub save_eigrproutingtblinfo(ByVal sw As System.IO.StreamWriter)
        Dim ll As String
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<eigrp information>")
        mycommand1 = New OleDbCommand("SELECT * FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] order by [" & eiiptbl & "].[eiip_index] ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            tmp = reader(0)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            tmp = reader(1)
            tmp = "<" & tmp & ">"
            sw.WriteLine(tmp)
            For i = 2 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)
            Next

        End While

        reader.Close()
    End Sub
#End Region
    ''' <summary>
    ''' The description is written after its header with a single WriteLine, so any line breaks
    ''' inside net_des make it span several lines of the file.
    ''' </summary>
    Private Sub save_networkdescription(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("<description>")

        sw.WriteLine(net_des)
    End Sub
#Region "switch parameters"
    ''' <summary>
    ''' Dumps vlan_info under "&lt;vlan information&gt;": each column value on its own line in
    ''' column order, null or empty as a blank line, and "EOR" after every row. A table with no rows
    ''' leaves only the header.
    ''' </summary>
    Private Sub save_vlaninfotofile(ByVal sw As System.IO.StreamWriter)
        Dim ll As String = ""
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<vlan information>")

        mycommand1 = New OleDbCommand("SELECT * FROM  vlan_info ", con)

        reader = mycommand1.ExecuteReader

        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""

                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If
                sw.WriteLine(tmp)

            Next
            sw.WriteLine("EOR")

        End While

        reader.Close()
    End Sub
    ''' <summary>
    ''' Dumps mac_addr under "&lt;mac information&gt;" in the same layout, one value per line with
    ''' "EOR" closing each row.
    ''' </summary>
    Private Sub save_macaddtofile(ByVal sw As System.IO.StreamWriter)
        Dim ll As String
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<mac information>")

        mycommand1 = New OleDbCommand("SELECT * FROM  mac_addr ", con)

        reader = mycommand1.ExecuteReader

        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)

            Next
            sw.WriteLine("EOR")
        End While

        reader.Close()

    End Sub
    ''' <summary>
    ''' Dumps port_security under "&lt;port security&gt;" in the same one-value-per-line layout with
    ''' "EOR" after each row.
    ''' </summary>
    Private Sub save_portsecuritytblinfo(ByVal sw As System.IO.StreamWriter)
        Dim ll As String
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        sw.WriteLine("<port security>")

        mycommand1 = New OleDbCommand("SELECT * FROM  port_security ", con)

        reader = mycommand1.ExecuteReader

        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)

            Next
            sw.WriteLine("EOR")

        End While

        reader.Close()
    End Sub
    ''' <summary>
    ''' Dumps the table named by frmaptble under a plain "framemap" header, in the same layout with
    ''' "EOR" ending each row.
    ''' </summary>
    Private Sub save_frame_maptblinfo(ByVal sw As System.IO.StreamWriter)

        sw.WriteLine("framemap")
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        mycommand1 = New OleDbCommand("SELECT * FROM  " & frmaptble & " ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)

            Next

            sw.WriteLine("EOR")
        End While

        reader.Close()
    End Sub
    ''' <summary>
    ''' Dumps int_device under the "intdevice" header, one value per line with "EOR" after each row;
    ''' the save routine writes it just before int_det.
    ''' </summary>
    Private Sub save_int_deviceinfotofile(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("intdevice")
        'start with interface information
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        mycommand1 = New OleDbCommand("SELECT * FROM  int_device ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If
                sw.WriteLine(tmp)

            Next
            sw.WriteLine("EOR")

        End While
        reader.Close()

    End Sub
    ''' <summary>
    ''' Dumps int_det under the "intdet" header in the same per-row layout, ending each row with
    ''' "EOR".
    ''' </summary>
    Private Sub save_intdetinfotofile(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("intdet")
        'start with interface information
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        mycommand1 = New OleDbCommand("SELECT * FROM  int_det ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)

            Next

            sw.WriteLine("EOR")

        End While

        reader.Close()
    End Sub
#End Region
    ''' <summary>
    ''' Dumps every column of the table named by osdevtble under a "virtual link" header, one value
    ''' per line with "EOR" after each row.
    ''' </summary>
    Private Sub save_virtuallinktofile(ByVal sw As System.IO.StreamWriter)
        sw.WriteLine("virtual link")
        Dim reader As OleDbDataReader
        Dim mycommand1 As OleDbCommand
        Dim tmpvar As String
        mycommand1 = New OleDbCommand("SELECT * FROM   " & osdevtble & " ", con)
        reader = mycommand1.ExecuteReader
        While reader.Read = True
            Dim y As Integer
            Dim i As Integer
            y = reader.FieldCount
            i = 0
            Dim tmp As String
            For i = 0 To y - 1
                tmp = ""
                If CStr(IIf(IsDBNull(reader(i)), "", reader(i))) <> "" Then
                    tmp = reader(i)
                End If

                sw.WriteLine(tmp)

            Next

            sw.WriteLine("EOR")

        End While

        reader.Close()
    End Sub
#End Region
#Region "designer form fields"
    ''' <summary>
    ''' Disabled together with the task tree whenever a task form is opened from the tree.
    ''' </summary>
    Friend WithEvents butconfigure As System.Windows.Forms.Button
#End Region
End Class
