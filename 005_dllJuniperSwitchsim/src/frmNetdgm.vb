Option Strict Off
Option Explicit On

Public Class frmNetdgm

    Dim blncloseclk As Boolean = False
    Dim blnselcloseclk As Boolean = False
    Dim strnetlabel As String
    Dim strnetdes As String
    Dim handcursor As Cursor


    Private Sub cboDevicelist_DropDownClosed(sender As Object, e As EventArgs) Handles cboDevicelist.DropDownClosed

        '******************************************************************************************************************************
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this event causes the selected items mapped device name to be passed to the procto_seldev_andexit function to continue to config screen'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        '******************************************************************************************************************************

        Dim dev_name As String
        Dim sel_dev As String
        Dim sel_netdevice As String
        Dim interface_name As String
        Dim interface_address As String
        Dim interface_mask As String
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('lstdevconfdet listbox is cleared'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        lstdevconfdet.Items.Clear()
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('variable sel_dev set to the text of the combolist'))
        'NOTIFYTRACE(('variable sel_netdevice set to a null string'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        sel_dev = cboDevicelist.Text
        sel_netdevice = ""
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('the combolist device text is mapped to system devicename from the device map list and sel_netdevice is set it that value'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        For i = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(i, 1) = cboDevicelist.Text Then
                sel_netdevice = user_System_devices_map(i, 0)
                sel_dev = user_System_devices_map(i, 1)
                Exit For
            End If
        Next
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('mapped values are fetched from the dev_names table '))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm As New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip," & _
            "interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        ocmddevicefrmnetdgm.Parameters.AddWithValue("@dev_name", If(sel_netdevice, ""))
        Dim oread As OleDb.OleDbDataReader = ocmddevicefrmnetdgm.ExecuteReader
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('the values are checked and if the datareader has rows then each fields are checked and assigned to local variables'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        If oread.HasRows Then
            oread.Read()
            dev_name = oread(0)
            lstdevconfdet.Items.Add(sel_dev)
        End If
        oread.Close()
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('Values are fetched from the dev_names table  with condition in the where clause and read'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm4 As New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip," & _
                    "interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        ocmddevicefrmnetdgm4.Parameters.AddWithValue("@dev_name", If(sel_netdevice, ""))
        Dim oread4 As OleDb.OleDbDataReader = ocmddevicefrmnetdgm4.ExecuteReader
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -begin
        'NOTIFYTRACE(('the datareader displays the values one by one and assigned to different variable and added in lstdevconfdet list box'))
        'DEBUGMODE('cboDevicelist_DropDownClosed (frmnetdgm)') -end
        While oread4.Read
            interface_name = oread4(1)
            interface_address = oread4(2)
            interface_mask = oread4(3)
            lstdevconfdet.Items.Add("Interface: " & interface_name)
            lstdevconfdet.Items.Add("IP Address: " & interface_address)
            lstdevconfdet.Items.Add("Mask Address: " & interface_mask)
        End While
        oread4.Close()

    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click

        '******************************************************************************************************************************
        'DEBUGMODE('butclose_Click (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this procedure closes the netdgm form with the required global values assigned'))
        'DEBUGMODE('butclose_Click (frmnetdgm)') -end
        '******************************************************************************************************************************
        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        'DEBUGMODE('butclose_Click (frmnetdgm)') -begin
        'NOTIFYTRACE(('calls the formclosing event'))
        'DEBUGMODE('butclose_Click (frmnetdgm)') -end
        Me.Close()

    End Sub

    Private Sub butselexit_Click(sender As Object, e As EventArgs) Handles butselexit.Click
        '******************************************************************************************************************************
        'DEBUGMODE('butselexit_Click (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this procedure checks whether the combobox is empty if not,call the procto_seldev_andexit procedure with the sel_dev value'))
        'DEBUGMODE('butselexit_Click (frmnetdgm)') -end
        '******************************************************************************************************************************
        Dim sel_dev As String
        If cboDevicelist.Text <> "" Then
            sel_dev = cboDevicelist.Text
            'DEBUGMODE('butselexit_Click (frmnetdgm)') -begin
            'NOTIFYTRACE(('calls the procto_seldev_andexit subroutine with the sel_dev value given'))
            'DEBUGMODE('butselexit_Click (frmnetdgm)') -end
            procto_seldev_andexit(sel_dev)
        End If
    End Sub

    Private Sub procto_seldev_andexit(sel_dev As String)
        Dim user_dev As String
        Dim user_dev_index As Integer
        Dim dev_cat As String
        '******************************************************************************************************************************
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sel_dev'))
        'NOTIFYTRACE(('this procedure transfers the selected device name to the config screen and sets the required global variables'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        '******************************************************************************************************************************

        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('variable user_device set to the sel_dev value passed as parameter'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        user_device = sel_dev
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('values are fetched from the device table and the device_used_ind and device_cat variables are assigned with the columns"Device_Name" and "Device_Cat"'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm1 As New OleDb.OleDbCommand("select * from Device where Device_Name = ?", con)
        ocmddevicefrmnetdgm1.Parameters.AddWithValue("@Device_Name", If(user_device, ""))
        Dim oread1 As OleDb.OleDbDataReader = ocmddevicefrmnetdgm1.ExecuteReader
        If oread1.HasRows Then
            oread1.Read()
            dev_used_ind = oread1(0)
            device_cat = oread1(1)
        End If
        oread1.Close()
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('the user_System_devices_map list gets looped and when the user_device value is equal to the 2nd column of it,the value at the first column is copied to the system_device variable and the loop is exited'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        For i = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(i, 1) = user_device Then
                system_device = user_System_devices_map(i, 0)
                Exit For
            End If
        Next
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('the global variable values are set to the required values'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        user_host = "user" & "@" & user_device
        prompt = ">"
        mode = "om"
        cmd_banner = ""
        telnet_session = False
        cli_prompt = user_host & prompt
        blnselcloseclk = True
        blncloseclk = False
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -begin
        'NOTIFYTRACE(('calls the formclosing event'))
        'DEBUGMODE('procto_seldev_andexit (frmnetdgm)') -end
        Me.Close()


    End Sub

    Private Sub frmNetdgm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        '******************************************************************************************************************************
        'DEBUGMODE('frmNetdgm_FormClosing (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this event sets the global variables used to check they gblnnetdgmclose variable value based on the form being exited through close,cancel or the select and exit buttons'))
        'DEBUGMODE('frmNetdgm_FormClosing (frmnetdgm)') -end
        '******************************************************************************************************************************
        If Not blnselcloseclk And Not blncloseclk Then
            gblnnetdgmclose = True
        Else
            If blnselcloseclk And Not blncloseclk Then
                blnselcloseclk = False
                gblnnetdgmclose = False
            Else
                If Not blnselcloseclk And blncloseclk Then
                    blncloseclk = False
                    gblnnetdgmclose = True
                End If
            End If
        End If

    End Sub

    Private Sub frmNetdgm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim strinterfacename As String
        Dim stripaddress As String
        Dim strmaskaddress As String
        Dim ointval As Integer
        Dim devname As String = ""
        Dim dispname As String = ""
        Dim sel_dev As String = ""
        Dim sel_netdevice As String = ""
        Dim interface_name As String
        Dim interface_address As String
        Dim interface_mask As String

        '******************************************************************************************************************************
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this procedure restores the previous netdgm form settings and loads the netdgm picturebox  and displays the required device details'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        '******************************************************************************************************************************


        procto_restoreformsettings()
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('The global variable value is set to false and restore form settings procedure is called'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        gblnnetdgmclose = False
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('each form settings are fetched from the registry and assigned to local variables'))
        'NOTIFYTRACE(('if the max column value is not empty or "0", then if max value is "2" then the maximised screen is set,else a normal screen with the previous left,top,width and height set values'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        procto_restoreformsettings()
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('the position of the last "." present in the specified file path string is estimated'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        ointval = InStrRev(ndgmpath, ".")
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('picturebox is loaded with the netdgm image present in the stored path location'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        ' GDI+ opens the file itself, so on Mono the path needs the system's separator.
        picnetdgm.Load(ndgmpath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('if the f iletath is not equala to "" then we call the fetchdevcoord_savetotable subroutine to fetch the device coordinates and save onto the table'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        If strjfilepath <> "" Then
            fetchdevcoord_savetotable()
        End If
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('the txtnetdes textbox is displayed with the net description information'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        txtNetDesc.Text = net_des
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('this loop adds the value of the 2nd column on the user_System_devices_map list to the cboDevicelist combobox until the ubound value of the list'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end

        For i = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(i, 1) <> "" Then
                cboDevicelist.Items.Add(user_System_devices_map(i, 1))
            End If
        Next
        cboDevicelist.SelectedIndex = 0
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('device names are fetched by mapping the name to system device value from the dev_names table '))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        For i = 0 To UBound(user_System_devices_map) - 1
            If user_System_devices_map(i, 1) = cboDevicelist.Text Then
                sel_netdevice = user_System_devices_map(i, 0)
                sel_dev = user_System_devices_map(i, 1)
                Exit For
            End If
        Next
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('dev_name values are fetched from dev_names table'))
        'NOTIFYTRACE(('values are fetched from dev_names table based on condition and the databaases contents are assigned to a variable'))
        'NOTIFYTRACE(('the datareader contents are read and assigned to the devname and read is closed'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm2 As New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip," & _
        "interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        ocmddevicefrmnetdgm2.Parameters.AddWithValue("@dev_name", If(sel_netdevice, ""))
        Dim oread2 As OleDb.OleDbDataReader = ocmddevicefrmnetdgm2.ExecuteReader
        If oread2.Read() Then
            devname = oread2(0)
        End If
        oread2.Close()
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('dev_name in context values are assigned to the lstdevconfdet listbox'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        lstdevconfdet.Items.Add(sel_dev)
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('values are fetched from the tables and the datareader assigns the values one by one and are added on the listbox'))
        'NOTIFYTRACE(('the datareader is closed and the condto_dispnetworkdes subroutine is called'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm3 As New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip," & _
            "interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        ocmddevicefrmnetdgm3.Parameters.AddWithValue("@dev_name", If(sel_netdevice, ""))
        Dim oread3 As OleDb.OleDbDataReader = ocmddevicefrmnetdgm3.ExecuteReader
        While oread3.Read
            strinterfacename = oread3(1)
            stripaddress = oread3(2)
            strmaskaddress = oread3(3)
            lstdevconfdet.Items.Add("Interface: " & strinterfacename)
            lstdevconfdet.Items.Add("IP Address: " & stripaddress)
            lstdevconfdet.Items.Add("Mask Address: " & strmaskaddress)
        End While
        oread3.Close()
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -begin
        'NOTIFYTRACE(('condto_dispnetworkdes is called'))
        'DEBUGMODE('frmNetdgm_Load (frmnetdgm)') -end
        condto_dispnetworkdes()

    End Sub

    Private Sub condto_dispnetworkdes()
        '******************************************************************************************************************************
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -begin
        'NOTIFYTRACE(('this procedure checks whether the netdescription has a network diagram label and estimates and displays the textboxes based on the availability of label information '))
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -end
        '******************************************************************************************************************************

        strnetdes = net_des
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -begin
        'NOTIFYTRACE(('checkfornetdes subroutine is called to separately fetch the original net description string and netlabel information'))
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -end
        checkfornetdes(strnetdes)
        txtNetDesc.Text = ""
        txtNetDesc.Text = strnetdes
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -begin
        'NOTIFYTRACE(('if the strnetlabel value is not equal to null,then the values are displayed and the label textboxrowstyle is estimated accordingly'))
        'NOTIFYTRACE(('if the label information is not available then the rowstyle values are estimated accordingly and are displayed'))
        'DEBUGMODE('condto_dispnetworkdes (frmnetdgm)') -end
        If strnetlabel <> "" Then
            lblnetlabel.Visible = True
            lblnetlabel.Text = strnetlabel
            TableLayoutPanel2.RowStyles(0).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles(0).Height = 25
            TableLayoutPanel2.RowStyles(1).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles(1).Height = 80
        Else
            TableLayoutPanel2.RowStyles(0).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles(0).Height = 0
            TableLayoutPanel2.RowStyles(1).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles(1).Height = 100
        End If

    End Sub
    Private Sub checkfornetdes(ByVal strdes As String)
        Dim strnetlbl As String
        Dim strnetdesc As String
        '******************************************************************************************************************************
        'DEBUGMODE('checkfornetdes (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:strdes'))
        'NOTIFYTRACE(('this procedure fetches the net label and original net description separately from the whole string'))
        'DEBUGMODE('checkfornetdes (frmnetdgm)') -end
        '******************************************************************************************************************************
        'DEBUGMODE('checkfornetdes (frmnetdgm)') -begin
        'NOTIFYTRACE(('position is estimated based on the location value of the "#" string in the description string'))
        'NOTIFYTRACE(('if the string value is found then ,original net description and netlabel values are fetched by stripping off their character values and suitably adjusting the location value'))
        'DEBUGMODE('checkfornetdes (frmnetdgm)') -end
        Dim position As Integer = InStr(strdes, "#")
        If position > 0 Then
            strnetdes = Mid(strdes, 1, position - 1)
            strnetlabel = Mid(strdes, position + 1)
        End If

    End Sub

    Private Sub fetchdevcoord_savetotable()

        Dim Strfields As String = ""
        Dim Strvalues As String = ""
        Dim count As Integer
        Dim Fieldname() As String
        Dim Ival As Integer
        Dim StrCtr As String
        Dim strscrrec As String
        '******************************************************************************************************************************
        'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
        'NOTIFYTRACE(('this procedure reads the saved netdgm file with the coordinates and assigns the coordinates to the netdgm_devcoord table'))
        'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
        '******************************************************************************************************************************
        'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
        'NOTIFYTRACE(('variable strfileapth is set to the strjfilepath value'))
        'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
        Dim strfilepath As String = strjfilepath
        If System.IO.File.Exists(strfilepath) Then
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('file is opened and read in binary mode for processing '))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            Dim strcontnetdgm As System.IO.FileStream = New System.IO.FileStream(strfilepath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim strread As System.IO.StreamReader = New System.IO.StreamReader(strcontnetdgm)
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('file is read until the end of the file one line at a time'))
            'NOTIFYTRACE(('if the <dev_coordinates> is found then the loop is exited'))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            Do While strread.Peek <> -1
                strscrrec = strread.ReadLine
                strscrrec = Trim(strscrrec)
                If strscrrec = "<dev_coordinates>" Then
                    Exit Do
                End If
            Loop
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('values are fetched from with the empty table'))
            'NOTIFYTRACE(('field count is estimated and and loop gets executed ,each time till the field count'))
            'NOTIFYTRACE(('fieldnames are fetched from the netdgm_devcoord table and assigned to variable StrFields and  the field types are fetched from the fieldindex and assigned to fieldname array'))
            'NOTIFYTRACE(('Fields variablevalue is left stripped and the loop variable and fields count is initialized'))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            Dim ocmddevicefrmnetdgm5 As OleDb.OleDbCommand
            ocmddevicefrmnetdgm5 = New OleDb.OleDbCommand("select * from netdgm_devcoord", con)
            Dim oread5 As OleDb.OleDbDataReader
            ocmddevicefrmnetdgm5.ExecuteNonQuery()
            oread5 = ocmddevicefrmnetdgm5.ExecuteReader

            oread5.Read()
            Dim intercount As Integer
            intercount = oread5.FieldCount - 1
            ReDim Fieldname(intercount)
            For count = 0 To intercount
                Strfields = Strfields & oread5.GetName(count) & ","
                Fieldname(count) = oread5.GetFieldType(count).ToString
            Next
            Strfields = Microsoft.VisualBasic.Left(Strfields, Microsoft.VisualBasic.Len(Strfields) - 1)
            oread5.Close()

            Ival = 0

            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('netdgm_devcoord table is deleted '))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            Dim ocmddevicefrmnetdgm6 As OleDb.OleDbCommand
            ocmddevicefrmnetdgm6 = New OleDb.OleDbCommand("delete * from netdgm_devcoord", con)
            ocmddevicefrmnetdgm6.ExecuteNonQuery()
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('until the end of file is reached,the file values are read one line at a time,each value is left stripped '))
            'NOTIFYTRACE(('if the line value is null then the loop is stopped'))
            'NOTIFYTRACE(('if the end of rec(EOR) has reached then the last field value is stripped off the last few values and the record is inserted into netdgm_devcoord table and strvalues,incremented local variables are set to empty'))
            'NOTIFYTRACE(('until end of rec has not reached,each string value is stored to the strCtr variable and is concatenated to the Strvalues variable and the incremented variable is incremented'))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            Do While strread.Peek <> -1
                strscrrec = strread.ReadLine
                strscrrec = Trim(strscrrec)
                If strscrrec = "" Then
                    Exit Do
                End If
                If InStr(strscrrec, "EOR") = 1 Then

                    Strvalues = Microsoft.VisualBasic.Left(Strvalues, Microsoft.VisualBasic.Len(Strvalues) - 1)

                    Dim ocmddevicefrmnetdgm7 As OleDb.OleDbCommand
                    ocmddevicefrmnetdgm7 = New OleDb.OleDbCommand("insert into netdgm_devcoord(" & Strfields & ") values(" & Strvalues & ")", con)
                    ocmddevicefrmnetdgm7.ExecuteNonQuery()

                    Strvalues = ""

                    Ival = 0
                Else
                    StrCtr = configstr(strscrrec, Fieldname(Ival))
                    Strvalues = Strvalues & StrCtr & ","
                    Ival = Ival + 1
                End If

            Loop
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -begin
            'NOTIFYTRACE(('stream is destroyed '))
            'DEBUGMODE('fetchdevcoord_savetotable (frmnetdgm)') -end
            strread.Close()
        End If

    End Sub

    Private Sub procto_restoreformsettings()

        Dim leftval As String
        Dim topval As String
        Dim widthval As String
        Dim heightval As String
        Dim maxofcolval As String

        '******************************************************************************************************************************
        'DEBUGMODE('procto_restoreformsettings (frmnetdgm)') -begin
        'NOTIFYTRACE(('this procedure fetches the values from the registry and restores the form settings'))
        'DEBUGMODE('procto_restoreformsettings (frmnetdgm)') -end
        '******************************************************************************************************************************
        'DEBUGMODE('procto_restoreformsettings (frmnetdgm)') -begin
        'NOTIFYTRACE(('each form settings are fetched from the registry and assigned to local variables'))
        'NOTIFYTRACE(('if the max column value is not empty or "0", then if max value is "2" then the maximised screen is set,else a normal screen with the previous left,top,width and height set values'))
        'DEBUGMODE('procto_restoreformsettings (frmnetdgm)') -end
        leftval = GetSetting("Juniper", "frmnetdgm", "Left", "")
        topval = GetSetting("Juniper", "frmnetdgm", "Top", "")
        widthval = GetSetting("Juniper", "frmnetdgm", "Width", "")
        heightval = GetSetting("Juniper", "frmnetdgm", "Height", "")
        maxofcolval = GetSetting("Juniper", "frmnetdgm", "Max", "")
        If maxofcolval <> "" Then
            If CDbl(maxofcolval) = 2 Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If CDbl(maxofcolval) <> 1 Then
                    'if the current windowstate is not maximised and the values passed are not "0" for which values adjustment of the screen needs to be done
                    If leftval = "" And topval = "" And widthval = "" And heightval = "" Then

                    Else
                        Me.Left = leftval
                        Me.Top = topval
                        Me.Width = widthval
                        Me.Height = heightval
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub picnetdgm_MouseDown(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseDown
        Dim clickx As Single
        Dim clicky As Single
        Dim panelleft As Single
        Dim paneltop As Single
        Dim panelht As Single
        Dim panelwd As Single
        Dim dev_name As String
        Dim opanelreader As OleDb.OleDbDataReader
        Dim i As Integer

        '******************************************************************************************************************************
        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this event estimates the click values if they lie within the panel region and fetches the device name from the database table and based on mapping values calls the procto_seldev_andexit with the system device name'))
        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -end
        '******************************************************************************************************************************
        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -begin
        'NOTIFYTRACE(('the local variables clickx and clicky are set to the x and y coordinates of the picturebox image'))
        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -end
        clickx = e.X
        clicky = e.Y

        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -begin
        'NOTIFYTRACE(('loops until the value of the clickpoints lies within the start and stop values of the panel'))
        'DEBUGMODE('picnetdgm_MouseDown (frmnetdgm)') -end
        Dim ocmddevicefrmnetdgm9 As OleDb.OleDbCommand
        ocmddevicefrmnetdgm9 = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
        opanelreader = ocmddevicefrmnetdgm9.ExecuteReader
        While opanelreader.Read
            panelleft = opanelreader("CtlLeft")
            paneltop = opanelreader("CtlTop")
            panelht = opanelreader("CtlHeight")
            panelwd = opanelreader("CtlWidth")
            If clickx >= panelleft And clickx <= (panelleft + panelwd) And clicky >= paneltop And clicky <= (paneltop + panelht) Then
                dev_name = opanelreader(6)
                For i = 0 To UBound(user_System_devices_map) - 1
                    If user_System_devices_map(i, 0) = dev_name Then
                        dev_name = user_System_devices_map(i, 1)
                        Exit For
                    End If
                Next
                procto_seldev_andexit(dev_name)
                Exit While
            Else
                picnetdgm.Cursor = Cursors.Default
            End If
        End While
        opanelreader.Close()

    End Sub

    Private Sub check_thecoordinatesin_hostnamestable(ByVal clickx As Single,
                                                     ByVal clicky As Single)
        Dim ohostreader As OleDb.OleDbDataReader
        Dim hostleft As Single
        Dim hosttop As Single
        Dim dev_name As String
        '******************************************************************************************************************************
        'DEBUGMODE('check_thecoordinatesin_hostnamestable (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:clickx,clicky'))
        'NOTIFYTRACE(('this procedure is not used as it becomes unnecessary in processing'))
        'NOTIFYTRACE(('this procedure estimates the click values if they lie within the hostname component region and fetches the device name from the database table and based on mapping values calls the procto_seldev_andexit with the system device name'))
        'NOTIFYTRACE(('later unused procedures can be clubbed and a new procedure for different user purposes can be created'))
        'DEBUGMODE('check_thecoordinatesin_hostnamestable (frmnetdgm)') -end
        '******************************************************************************************************************************
        Dim ocmddevicefrmnetdgm10 As OleDb.OleDbCommand
        ocmddevicefrmnetdgm10 = New OleDb.OleDbCommand("select * from hostnames", con)
        ohostreader = ocmddevicefrmnetdgm10.ExecuteReader
        'DEBUGMODE('check_thecoordinatesin_hostnamestable (frmnetdgm)') -begin
        'NOTIFYTRACE(('loops until the value of the clickpoints lies within the start and stop values of the hostleft and host top dimensions'))
        'NOTIFYTRACE(('if both conditions are satisfied the the device name value is fetched and mapped with the system device name on the map list which is passed as a parameter to the procto_seldev_andexit procedure'))
        'NOTIFYTRACE(('the data reader is then closed'))
        'DEBUGMODE('check_thecoordinatesin_hostnamestable (frmnetdgm)') -end
        While ohostreader.Read
            hostleft = ohostreader(2)
            hosttop = ohostreader(3)
            If clickx >= hostleft And clickx <= (hostleft + 50) And clicky >= hosttop And clicky <= (hosttop + 50) Then
                dev_name = ohostreader(1)
                For i = 0 To UBound(user_System_devices_map) - 1
                    If user_System_devices_map(i, 0) = dev_name Then
                        dev_name = user_System_devices_map(i, 1)
                        Exit For
                    End If
                Next
                procto_seldev_andexit(dev_name)
                Exit While
            End If
        End While
        ohostreader.Close()

    End Sub

    Private Sub picnetdgm_MouseMove(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseMove
        Dim clickx As Single
        Dim clicky As Single
        Dim panelleft As Single
        Dim paneltop As Single
        Dim panelht As Single
        Dim panelwd As Single
        Dim opanelreader As OleDb.OleDbDataReader

        '******************************************************************************************************************************
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this event changes cursor icon when the cursor passes over the drivenode and the panel'))
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -end
        '******************************************************************************************************************************
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -begin
        'NOTIFYTRACE(('the local variables clickx and clicky are set to the x and y coordinates of the picturebox image'))
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -end
        clickx = e.X
        clicky = e.Y
        Dim ocmddevicefrmnetdgm11 As OleDb.OleDbCommand
        ocmddevicefrmnetdgm11 = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
        opanelreader = ocmddevicefrmnetdgm11.ExecuteReader
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -begin
        'NOTIFYTRACE(('loops until the value of the clickpoints lies within the start and stop values of the panel'))
        'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -end
        While opanelreader.Read
            panelleft = opanelreader("CtlLeft")
            paneltop = opanelreader("CtlTop")
            panelht = opanelreader("CtlHeight")
            panelwd = opanelreader("CtlWidth")
            If clickx >= panelleft And clickx <= (panelleft + panelwd) And clicky >= paneltop And clicky <= (paneltop + panelht) Then
                'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -begin
                'NOTIFYTRACE(('if coordinated are in range ,then the cursor icon is changed to hand shape'))
                'DEBUGMODE('picnetdgm_MouseMove (frmnetdgm)') -end
                If handcursor Is Nothing Then
                    Dim pointerback As New System.IO.MemoryStream(My.Resources.Hand)
                    handcursor = New Cursor(pointerback)
                End If
                picnetdgm.Cursor = handcursor
                Exit While
            Else
                picnetdgm.Cursor = Cursors.Default
            End If
        End While
        opanelreader.Close()

    End Sub

    Private Sub check_thecoordinatesin_devicenamestable_inmousemove(ByVal clickx As Single,
                                                     ByVal clicky As Single)
        Dim ohostreader As OleDb.OleDbDataReader
        Dim hostleft As Single
        Dim hosttop As Single

        Dim ocmddevicefrmnetdgm12 As OleDb.OleDbCommand
        ocmddevicefrmnetdgm12 = New OleDb.OleDbCommand("select * from hostnames", con)
        ohostreader = ocmddevicefrmnetdgm12.ExecuteReader
        While ohostreader.Read
            hostleft = ohostreader(2)
            hosttop = ohostreader(3)
            If clickx >= hostleft And clickx <= (hostleft + 50) And clicky >= hosttop And clicky <= (hosttop + 50) Then

                Dim pointerback As New System.IO.MemoryStream(My.Resources.Hand)
                picnetdgm.Cursor = New Cursor(pointerback)
                Exit While
            Else
                picnetdgm.Cursor = Cursors.Default

            End If
        End While
        ohostreader.Close()
    End Sub

    Private Sub panelnetdgm_MouseEnter(sender As Object, e As EventArgs) Handles panelnetdgm.MouseEnter
        '******************************************************************************************************************************
        'DEBUGMODE('panelnetdgm_MouseEnter (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this event selects the netdgm panel region '))
        'DEBUGMODE('panelnetdgm_MouseEnter (frmnetdgm)') -end
        '******************************************************************************************************************************
        panelnetdgm.Focus()
    End Sub

    Private Sub panelnetdgm_MouseWheel(sender As Object, e As MouseEventArgs) Handles panelnetdgm.MouseWheel

        '******************************************************************************************************************************
        'DEBUGMODE('panelnetdgm_MouseWheel (frmnetdgm)') -begin
        'NOTIFYTRACE(('Variables passed are:sender,e'))
        'NOTIFYTRACE(('this procedure provides ther vertical scroll functionality when the mouse wheel is moved'))
        'DEBUGMODE('panelnetdgm_MouseWheel (frmnetdgm)') -end
        '******************************************************************************************************************************
        If e.Delta > 0 Then
            If (panelnetdgm.VerticalScroll.Value - 2) >= panelnetdgm.VerticalScroll.Minimum Then
                panelnetdgm.VerticalScroll.Value -= 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Minimum
            End If
        Else
            If (panelnetdgm.VerticalScroll.Value + 2) <= panelnetdgm.VerticalScroll.Maximum Then
                panelnetdgm.VerticalScroll.Value += 2
            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Maximum
            End If
        End If

    End Sub

End Class
