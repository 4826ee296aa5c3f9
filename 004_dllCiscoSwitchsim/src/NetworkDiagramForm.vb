' Shows a network diagram picture next to a list of IP addresses and masks for each device, and
' lets the user pick a device from the combo box or by clicking its region on the picture. Load
' restores the saved window bounds, loads the picture, fills the combo box from the HostName row
' of the table named by swvblestbl, and can import clickable regions from a text file into
' netdgm_devcoord. dev_sel carries the chosen device between methods: it holds a hostname until it
' is mapped to the matching column name of the variables table. Picking a device sets session
' globals such as device, deviceused and prompt. The form then closes, and the two close flags
' tell FormClosing what to store in gblnnetdgmclose.
Imports System.Data.OleDb


Public Class NetworkDiagramForm
    ''' <summary>
    ''' dev_sel first holds a hostname and is then replaced by the name of the variables-table
    ''' column whose HostName value matches; dev_hostname keeps the hostname.
    ''' </summary>
    Dim dev_sel, dev_hostname As String
    ''' <summary>
    ''' Set only by the Close button; FormClosing reads it and resets it.
    ''' </summary>
    Dim blncloseclk As Boolean = False
    ''' <summary>
    ''' Set by the select paths; FormClosing reads it to store False in gblnnetdgmclose, meaning a
    ''' device was chosen rather than the form just dismissed.
    ''' </summary>
    Dim blnselcloseclk As Boolean = False
    ''' <summary>
    ''' The parts of net_des before and after its first "#", filled by checkfornetdes.
    ''' </summary>
    Dim strnetlabel, strnetdes As String
    'whenever the form gets closed through the close button or gets closed through the alt+f4 
    ' the gblnnetdgmclose is set to true or false
    Private Sub NetworkDiagramForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Bounds are saved on every close path, before the flags are examined.
        saveform_settingstoregistry()
        ' With neither flag set, the form was closed from the title bar or Alt+F4, which counts as
        ' a plain close, the same as the Close button.
        If (blnselcloseclk = False And blncloseclk = False) Then
            gblnnetdgmclose = True
        ElseIf blnselcloseclk = True And blncloseclk = False Then
            blnselcloseclk = False
            gblnnetdgmclose = False
        ElseIf (blnselcloseclk = False And blncloseclk = True) Then
            blncloseclk = False
            gblnnetdgmclose = True
        End If
    End Sub

    Private Sub NetworkDiagramForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim inde As Integer
        Dim intnameoffile As String
        Dim intwidth As Integer
        Dim intheight As Integer
        gblnnetdgmclose = False
        ' Bounds are restored before any data loads, so the form appears at its saved position and
        ' size.
        procto_restoreformsettings()
        inde = InStrRev(ndgmpath, ".")
        ' The path is built with "\"; the picture is opened with the separator of the system.
        DiagramPictureBox.Load(Replace(ndgmpath, "\", IO.Path.DirectorySeparatorChar))

        ' Fills the combo box and the detail list; this needs the database Connection to be usable
        ' already.
        proctoload_defconf()
        'Adding coordinates to networkdiagrams
        If expfilepath <> "" Then
            fetchdevcoord_savetotable()
        End If
        strnetdes = net_des
        ' This function checks for "#" in network description(arbitrary).String after "#" gives the netdiagram label
        checkfornetdes(strnetdes)
        txtNetDesc.Text = ""
        txtNetDesc.Text = strnetdes
        ' Both rows use percent sizing, so the values act as relative shares: 25 and 80 give the
        ' label about a quarter of the space, and 0 and 100 give it all to the description.
        If strnetlabel <> "" Then

            lblnetlabel.Visible = True
            lblnetlabel.Text = strnetlabel
            TableLayoutPanel3.RowStyles.Item(0).SizeType = SizeType.Percent
            TableLayoutPanel3.RowStyles.Item(0).Height = 25
            TableLayoutPanel3.RowStyles.Item(1).SizeType = SizeType.Percent
            TableLayoutPanel3.RowStyles.Item(1).Height = 80
        Else
            TableLayoutPanel3.RowStyles.Item(0).SizeType = SizeType.Percent
            TableLayoutPanel3.RowStyles.Item(0).Height = 0
            TableLayoutPanel3.RowStyles.Item(1).SizeType = SizeType.Percent
            TableLayoutPanel3.RowStyles.Item(1).Height = 100
        End If

    End Sub
    ''' <summary>
    ''' Splits at the first "#" only, so later "#" characters stay in the label. The function
    ''' returns nothing and works by writing the two fields.
    ''' </summary>
    Private Function checkfornetdes(strdes As String)
        Dim inde As Integer
        inde = InStr(strdes, "#")
        If inde > 0 Then
            strnetdes = Mid(strdes, 1, inde - 1)

            strnetlabel = Mid(strdes, inde + 1)
        End If
    End Function
    ''' <summary>
    ''' The device list is filled before the details are built, because filling it raises the combo
    ''' box handler, which resets dev_sel and the list.
    ''' </summary>
    Private Sub proctoload_defconf()
        lstdevconfdet.Items.Clear()
        Dim devind As Integer
        Dim strconfdet As String
        ' Sets dev_sel to the column name of the first device. The combo box handler raised inside
        ' filldevin_combobox arrives at the same column through the same mapping.
        procto_find_devselanddevhostname() 'finds the hostname for the userselected device

        filldevin_combobox()
        devind = functoret_deviceindex(dev_sel)
        ' Index 2 reads the address straight from the variables table. Any other value, including
        ' 0 when the device has no row, lists interfaces from the joined interface table.
        If devind <> 2 Then
            procto_add_ipaddandmaskaddandintnametolistbox()
        Else
            fetch_ipaddandmaskfor_switch()
        End If
    End Sub
    Private Sub fetch_ipaddandmaskfor_switch()
        'fetching ip add for switch and adding it into the listbox
        Dim ipadd, maskadd, strdhcp, ipdhcp As String
        Dim myuatable As New DataTable
        ' Clears the list, header line included, so this method always rebuilds it from scratch.
        lstdevconfdet.Items.Clear()
        lstdevconfdet.Items.Add(cmbodevlist.Text)

        'fetching ip add
        Dim myuadapter As New Data.OleDb.OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        myuadapter.Fill(myuatable)
        For Each dr As DataRow In myuatable.Rows
            For Each dc As DataColumn In myuatable.Columns
                If StrComp(dc.ColumnName, dev_sel, CompareMethod.Text) = 0 Then
                    If dr(dc) = "NA" Then
                        ipadd = "Unassigned"
                    Else
                        ipadd = dr(dc)
                    End If
                    ipadd = "IpAddress:" + ipadd
                    lstdevconfdet.Items.Add(ipadd)
                    Exit For
                End If

            Next
        Next
        ' Only the rows are cleared. The table keeps its columns, so the second Fill reuses it for
        ' the mask row.
        myuatable.Rows.Clear()
        'fetching mask add
        Dim myuadapter1 As New Data.OleDb.OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        myuadapter1.Fill(myuatable)

        For Each dr As DataRow In myuatable.Rows
            For Each dc As DataColumn In myuatable.Columns
                If StrComp(dc.ColumnName, dev_sel, CompareMethod.Text) = 0 Then
                    If dr(dc) = "NA" Then
                        maskadd = "Unassigned"
                    Else
                        maskadd = dr(dc)
                    End If
                    maskadd = "Subnetmask:" + maskadd
                    lstdevconfdet.Items.Add(maskadd)
                    Exit For
                End If

            Next
        Next
        myuatable.Rows.Clear()
    End Sub


    ''' <summary>
    ''' The first query only tests whether any interface of dev_sel has an address other than 'UA'.
    ''' If one does, the second query lists every interface of the device, unassigned ones included.
    ''' If none does, control passes to confdet_ofipv6. Dotted subinterfaces are appended afterwards
    ''' in every case.
    ''' </summary>
    Private Sub procto_add_ipaddandmaskaddandintnametolistbox()
        'finds the ip and mask add for the router and switch and adds the into the listbox
        Dim myreader6, myreader7 As Data.OleDb.OleDbDataReader
        Dim int_type As String
        Dim intstring() As String
        Dim int_numpa As String = ""
        Dim mycmd8 As New Data.OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[ip]<>'UA'", Connection)
        mycmd8.Parameters.AddWithValue("@dev_name", If(dev_sel, ""))
        myreader6 = mycmd8.ExecuteReader

        If myreader6.HasRows = True Then 'checks if there are rows in the table which has ip add and mask add for the selected device
            lstdevconfdet.Items.Add(dev_sel)

            Dim mycmd1 As New Data.OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ?", Connection)
            mycmd1.Parameters.AddWithValue("@dev_name", If(dev_sel, ""))
            myreader7 = mycmd1.ExecuteReader

            'if there are rows fetch all the records from the table and display it


            While myreader7.Read
                int_type = (myreader7(0))
                int_type = functocheck_waninterfaces(int_type)

                ' Names that contain "." are subinterfaces; this loop skips them, and
                ' proctodisp_subintdet lists them.
                If InStr(int_type, ".") = 0 Then

                    intstring = Split(int_type, "/")
                    Dim int_type1, int_type2 As String
                    ' Shortens the slot part to its first and last characters, for example
                    ' "FastEthernet0/1" gives the prefix "F0" and the port "1". int_numpa is
                    ' declared outside the loop, so a later name without "/" keeps the prefix of
                    ' the last name that had one.
                    If UBound(intstring) > 0 Then
                        int_numpa = Strings.Left(intstring(0), 1)
                        int_type1 = Strings.Right(intstring(0), 1)
                        int_numpa = int_numpa & int_type1
                        int_type = intstring(1)

                    End If
                    Dim dispstring, dispnum, tempdispnum, dispnum1, dispnum2 As String
                    ' A port number of two or more characters becomes its first and last
                    ' characters, for example "24" stays "24". Both branches of the digit test
                    ' leave tempdispnum as the last character.
                    If Len(int_type) > 1 Then
                        dispnum = Strings.Left(int_type, 1)
                        tempdispnum = Strings.Right(int_type, 1)
                        dispnum1 = Strings.Left(tempdispnum, 1)

                        If Not (Asc(dispnum1) >= 49 And Asc(dispnum1) <= 57) Then
                            tempdispnum = Strings.Right(int_type, 1)
                        End If
                        dispnum2 = dispnum & tempdispnum
                    Else
                        dispnum2 = int_type
                    End If
                    If int_numpa <> "" Then
                        dispnum = int_numpa & "/" & dispnum2
                    Else
                        dispnum = dispnum2
                    End If
                    Dim ipad, masksub As String
                    ' Both the 'UA' marker and an empty value are shown as "Unassigned".
                    If (myreader7(1) = "UA" Or myreader7(1) = "") Then
                        ipad = "Unassigned"
                    Else
                        ipad = myreader7(1)
                    End If

                    ' Produces lines such as "F0/1_ipaddress:" followed by the address.
                    Dim str_ipadd As String = dispnum + "_ipaddress:" + ipad
                    lstdevconfdet.Items.Add(str_ipadd)


                    If (myreader7(2) = "UA" Or myreader7(2) = "") Then
                        masksub = "Unassigned"
                    Else
                        masksub = myreader7(2)
                    End If
                    Dim str_mask As String = dispnum + "_Subnetmask:" + masksub
                    lstdevconfdet.Items.Add(str_mask)

                End If
            End While
            myreader7.Close()


        Else
            confdet_ofipv6(dev_sel, dev_hostname)
        End If
        myreader6.Close()
        'serial interface ip config
        proctodisp_subintdet()

    End Sub
    ''' <summary>
    ''' Runs the same interface query again but keeps only names containing ".", and formats them as
    ''' subinterfaces.
    ''' </summary>
    Private Sub proctodisp_subintdet()

        'serial interface ip config

        Dim myreader9 As Data.OleDb.OleDbDataReader
        Dim serstr As String
        Dim pannum, pannum1, temppanum, panum2 As String
        ' pannum is set once, outside the loop, so the slot prefix found on one row carries over
        ' to later rows that lack "/".
        pannum = ""
        Dim mycmd11 As New Data.OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ?", Connection)
        mycmd11.Parameters.AddWithValue("@dev_name", If(dev_sel, ""))
        myreader9 = mycmd11.ExecuteReader
        Dim ipadd, masksub As String
        While (myreader9.Read)
            serstr = myreader9(0)
            serstr = functocheck_waninterfaces(serstr)
            Dim strint As String
            Dim serstr1() As String
            If InStr(serstr, ".") > 0 Then

                Dim intstring() As String
                intstring = Split(serstr, "/")
                ' With a "/", the whole text after the first "/" is kept: "FastEthernet0/0.10"
                ' becomes "F0/0.10".
                If UBound(intstring) > 0 Then
                    pannum = Strings.Left(intstring(0), 1)

                    pannum1 = Strings.Right(intstring(0), 1)
                    pannum = pannum & pannum1
                    serstr = intstring(1)
                    panum2 = intstring(1)


                ElseIf Len(serstr) > 1 Then

                    serstr1 = Split(serstr, ".")
                    Dim serstra As String = UCase(serstr1(0))
                    Dim serstr2, serstr3, serstr4 As String
                    serstr2 = Strings.Left(serstra, 1)
                    serstr3 = Strings.Right(serstra, 1)
                    serstr4 = serstr2 & serstr3
                    Dim serstr5 As String
                    If serstra = "SERIAL0" Then
                        serstr5 = Strings.Right(serstr, 2)
                    Else
                        serstr5 = Strings.Right(serstr, 3)
                    End If
                    If UCase(pannum) = "F0" Then
                        panum2 = serstr5

                    Else

                        panum2 = serstr4 & serstr5
                    End If

                Else
                    panum2 = serstr
                End If

                If pannum <> "" Then
                    temppanum = pannum & "/" & panum2
                Else
                    temppanum = panum2
                End If

                If (myreader9(1) = "UA" Or myreader9(1) = "") Then
                    ipadd = "Unassigned"
                Else
                    ipadd = myreader9(1)
                End If

                Dim str_ipadd As String = temppanum + "_ipaddress:" + ipadd
                lstdevconfdet.Items.Add(str_ipadd)

                If (myreader9(2) = "UA" Or myreader9(2) = "") Then
                    masksub = "Unassigned"
                Else
                    masksub = myreader9(2)
                End If
                Dim str_mask As String = temppanum + "_Subnetmask:" + masksub
                lstdevconfdet.Items.Add(str_mask)
            End If
        End While
        myreader9.Close()

    End Sub

    ''' <summary>
    ''' Looks up the device number by name (0 if the device is not found), then the DHCP address of
    ''' the named interface. When that address is set, it returns the mask of the first row whose
    ''' dhcp_type is 'server', a row not tied to this device. Otherwise it returns "UA". If no
    ''' server row exists, it returns Nothing.
    ''' </summary>
    Public Function fnd_dhcp_maskadd(ByVal inttype As String, ByVal devname As String) As String
        'looks into the dhcpinfo tbl
        'checks for the mask add at which dhcp isnt assigned
        Dim myreader_ter, myreader_dhcpin As Data.OleDb.OleDbDataReader
        Dim mask_add As String
        Dim str_ipadd As String = ""
        Dim refnum As Integer
        Dim mycmd_ter As New Data.OleDb.OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
        mycmd_ter.Parameters.AddWithValue("@dev_name", If(devname, ""))
        myreader_ter = mycmd_ter.ExecuteReader
        If myreader_ter.HasRows = True Then
            myreader_ter.Read()
            refnum = myreader_ter(0)
        End If
        myreader_ter.Close()


        ' refnum is an Integer, so concatenating it into the text can only add digits to the
        ' query.
        Dim mycmd_dhcp As New Data.OleDb.OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & refnum & " and int_name =?", Connection)
        mycmd_dhcp.Parameters.AddWithValue("@int_name", If(inttype, ""))
        myreader_dhcpin = mycmd_dhcp.ExecuteReader
        If myreader_dhcpin.HasRows = True Then
            myreader_dhcpin.Read()
            str_ipadd = (myreader_dhcpin(0))

        End If
        myreader_dhcpin.Close()
        If str_ipadd <> "UA" And str_ipadd <> "" Then
            Dim mycmd3 As New Data.OleDb.OleDbCommand("select mask_add from dhcp_info_tbl where dhcp_type='server'", Connection)
            myreader_dhcpin = mycmd3.ExecuteReader
            If myreader_dhcpin.HasRows = True Then
                myreader_dhcpin.Read()
                mask_add = myreader_dhcpin(0)
            End If
            myreader_dhcpin.Close()
        Else
            mask_add = "UA"
        End If
        Return mask_add
    End Function
    ''' <summary>
    ''' The query is bound to the field dev_sel, not to strdevname. Every caller here passes
    ''' dev_sel, so the two agree. It returns the first column of the matching device row, or 0 when
    ''' there is none.
    ''' </summary>
    Private Function functoret_deviceindex(ByVal strdevname As String) As Integer
        ' returns the index of the device
        Dim myreader As Data.OleDb.OleDbDataReader
        Dim devind As Integer = 0
        Dim mycmd As New Data.OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
        mycmd.Parameters.AddWithValue("@Device_Name", If(dev_sel, ""))
        myreader = mycmd.ExecuteReader
        If myreader.HasRows = True Then
            myreader.Read()
            devind = myreader(0)
        End If
        myreader.Close()
        Return (devind)
    End Function
    ''' <summary>
    ''' SaveSetting writes under the VB application settings key for "CiscoJunos_SwitchSim".
    ''' Maximized stores only Max=2 and keeps the older bounds. Normal stores the bounds with Max=0.
    ''' A minimized form stores nothing.
    ''' </summary>
    Private Sub saveform_settingstoregistry()
        'SAVES THESIZE AND POSITION OF THE FORM WHEN IT IS CLOSED THROUGH CLOSE BUTTON OR ALT+F4 
        'SO WHEN IT IS REOPENED THE FORM COMESBACK WITH THE SAVED POSITION AND SIZE SETTINGS

        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Max", CStr(2))
            Exit Sub
        ElseIf Me.WindowState = FormWindowState.Normal Then
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Left", CStr(Me.Left))
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Top", CStr(Me.Top))
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Width", CStr(Me.Width))
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Height", CStr(Me.Height))
            SaveSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Max", CStr(0))
        End If
    End Sub

    ''' <summary>
    ''' Reads the HostName row. In "switchvariables" the device columns start at index 1; in the
    ''' other table they start at 2 and only even indices are scanned. The hostname found at the
    ''' start index is then replaced by the name of the first column holding that same value.
    ''' </summary>
    Private Sub procto_find_devselanddevhostname()
        'find the hostname for the userselected device

        Dim i, icnt As Integer
        Dim myreader4 As Data.OleDb.OleDbDataReader
        icnt = 0
        Dim mycmd5 As New Data.OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", Connection)
        myreader4 = mycmd5.ExecuteReader
        myreader4.Read()


        icnt = myreader4.FieldCount

        Dim ind As Integer
        'checks for the table type and accordingly the index of the value for the selected index is decided.

        If swvblestbl = "switchvariables" Then
            ind = 1
        Else
            ind = 2
        End If

        dev_sel = myreader4(ind)
        dev_hostname = dev_sel
        If swvblestbl = "switchvariables" Then
            For i = 1 To icnt - 1

                If myreader4(i) = dev_sel Then
                    dev_sel = myreader4.GetName(i)
                    Exit For
                End If
            Next


        Else
            For i = 2 To icnt Step 2

                If myreader4(i) = dev_sel Then
                    dev_sel = myreader4.GetName(i)
                    Exit For
                End If
            Next
        End If
        myreader4.Close()

    End Sub
    ''' <summary>
    ''' Same mapping as procto_find_devselanddevhostname, but it starts from the hostname already in
    ''' dev_sel. It also clears the detail list so the combo box handler can rebuild it.
    ''' </summary>
    Private Sub procto_find_devselanddevhostname1()
        'find the hostname for the userselected device

        Dim i, icnt As Integer
        Dim myreader1 As Data.OleDb.OleDbDataReader
        icnt = 0
        Dim mycmd5 As New Data.OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", Connection)
        myreader1 = mycmd5.ExecuteReader
        myreader1.Read()


        icnt = myreader1.FieldCount

        Dim ind As Integer
        'checks for the table type and accordingly the index of the value for the selected index is decided.

        If swvblestbl = "switchvariables" Then
            ind = 1
        Else
            ind = 2
        End If

        If swvblestbl = "switchvariables" Then
            For i = 1 To icnt - 1

                If myreader1(i) = dev_sel Then
                    dev_sel = myreader1.GetName(i)
                    Exit For
                End If
            Next


        Else
            For i = 2 To icnt Step 2

                If myreader1(i) = dev_sel Then
                    dev_sel = myreader1.GetName(i)
                    Exit For
                End If
            Next
        End If
        myreader1.Close()
        lstdevconfdet.Items.Clear()

    End Sub
    'restores the settings(width,top,left values) of the screen when it is reopened from the registry after it is closed
    Private Sub procto_restoreformsettings()
        Dim WasML As String = GetSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Left", "")
        Dim WasMT As String = GetSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Top", "")
        Dim WasMW As String = GetSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Width", "")
        Dim WasMH As String = GetSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Height", "")
        Dim WasMX As String = GetSetting("CiscoJunos_SwitchSim", "frmnetdgm", "Max", "")
        If WasMX <> "" Then
            If CDbl(WasMX) = 2 Then
                Me.WindowState = FormWindowState.Maximized
                Exit Sub
            ElseIf CDbl(WasMX) <> 1 Then
                If (WasML = "" And WasMT = "" And WasMW = "" And WasMH = "") Then
                Else
                    Me.Left = CInt(WasML) 'Recreate current position
                    Me.Top = CInt(WasMT)
                    Me.Width = CInt(WasMW)
                    Me.Height = CInt(WasMH)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' If the device has any IPv6 address other than 'UA', it adds a header line and then lists
    ''' every IPv6 row. Otherwise it falls back to listing all IPv4 interfaces. devname must be the
    ''' column name, because it is matched against dev_name.
    ''' </summary>
    Public Sub confdet_ofipv6(ByVal devname As String, ByVal devname1 As String)
        'looks for rows in the table and dislay configuration details related to ipv6
        Dim ipadd, maskadd, ipvfulladd As String
        Dim myreader3, myreader4 As Data.OleDb.OleDbDataReader
        Dim mycmd4 As New Data.OleDb.OleDbCommand("select IPV_Info.int_name,IPV_Info.ip_fulladd,IPV_Info.subnet_mask from " & DeviceTable & " inner join IPV_Info on [" & DeviceTable & "].[dev_no]= IPV_Info.ref where [" & DeviceTable & "].[dev_name]=? and IPV_Info.ip_fulladd<>'UA'", Connection)
        mycmd4.Parameters.AddWithValue("@dev_name", If(devname, ""))

        myreader3 = mycmd4.ExecuteReader
        If myreader3.HasRows = True Then
            lstdevconfdet.Items.Add(cmbodevlist.Text & "(IPV6_Address)")
            Dim mycmd As New Data.OleDb.OleDbCommand("select IPV_Info.int_name,IPV_Info.ip_fulladd,IPV_Info.subnet_mask from " & DeviceTable & " inner join IPV_Info on [" & DeviceTable & "].[dev_no]= IPV_Info.ref where [" & DeviceTable & "].[dev_name]=?", Connection)
            mycmd.Parameters.AddWithValue("@dev_name", If(devname, ""))

            myreader4 = mycmd.ExecuteReader


            While myreader4.Read()

                Dim intname As String = (myreader4(0))
                intname = functocheck_waninterfaces(intname)

                Dim strp() As String
                Dim inttype1, inttype2, inttype3, inttype4 As String

                'checks for "/" and accordingly the int_name string is split and stored
                strp = Split(intname, "/")
                ' "GigabitEthernet0/12" becomes "G0/12", and a name without "/" such as "Vlan1"
                ' becomes "V1". Only the parts before and after the first "/" are used.
                If UBound(strp) > 0 Then

                    inttype1 = Strings.Left(strp(0), 1)
                    inttype2 = Strings.Right(strp(0), 1)

                    inttype3 = Strings.Left(strp(1), 1)
                    If Len(strp(1)) > 1 Then
                        inttype4 = Strings.Right(strp(1), 1)

                        ipvfulladd = inttype1 & inttype2 & "/" & inttype3 & inttype4
                    Else
                        ipvfulladd = inttype1 & inttype2 & "/" & inttype3
                    End If

                Else

                    ipvfulladd = Strings.Left(intname, 1)
                    intname = Strings.Right(intname, 1)
                    ipvfulladd = ipvfulladd & intname

                End If
                If (myreader4(1) = "UA" Or myreader4(1) = "") Then
                    ipadd = "Unassigned"
                Else
                    ipadd = myreader4(1)
                End If

                ' The address follows the short name directly after ":", with no "_ipaddress" tag,
                ' unlike the IPv4 lines.
                Dim stripadd As String = ipvfulladd & ":" & ipadd
                lstdevconfdet.Items.Add(stripadd)
                If (myreader4(2) = "UA" Or myreader4(2) = "") Then
                    maskadd = "Unassigned"
                Else
                    maskadd = myreader4(2)
                End If

                Dim strsubmask As String = ipvfulladd + "_SubnetMask:" + maskadd
                lstdevconfdet.Items.Add(strsubmask)

            End While
            myreader4.Close()
        Else
            procto_add_ipmaskinterfacedetto_listbox(devname, devname1) 'function call to fetch ip and mask add of interfaces
        End If
        myreader3.Close()
    End Sub

    'fetches the ip add and mask add of interfaces for the device and addss it into the listbox
    Private Sub procto_add_ipmaskinterfacedetto_listbox(ByVal devname As String, ByVal devname1 As String)
        Dim myreader6 As Data.OleDb.OleDbDataReader
        Dim int_type As String
        Dim intstring() As String
        Dim int_numpa As String = ""
        lstdevconfdet.Items.Add(cmbodevlist.Text)
        Dim mycmd8 As New Data.OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        mycmd8.Parameters.AddWithValue("@dev_name", If(devname, ""))
        myreader6 = mycmd8.ExecuteReader

        While myreader6.Read
            int_type = (myreader6(0))
            int_type = functocheck_waninterfaces(int_type)

            If InStr(int_type, ".") = 0 Then

                intstring = Split(int_type, "/")
                Dim int_type1, int_type2 As String
                If UBound(intstring) > 0 Then
                    int_numpa = Strings.Left(intstring(0), 1)
                    int_type1 = Strings.Right(intstring(0), 1)
                    int_numpa = int_numpa & int_type1
                    int_type = intstring(1)

                End If
                Dim dispstring, dispnum, tempdispnum, dispnum1, dispnum2 As String
                If Len(int_type) > 1 Then
                    dispnum = Strings.Left(int_type, 1)
                    tempdispnum = Strings.Right(int_type, 1)
                    dispnum1 = Strings.Left(tempdispnum, 1)

                    If Not (Asc(dispnum1) >= 49 And Asc(dispnum1) <= 57) Then
                        tempdispnum = Strings.Right(int_type, 1)
                    End If
                    dispnum2 = dispnum & tempdispnum
                Else
                    dispnum2 = int_type
                End If
                If int_numpa <> "" Then
                    dispnum = int_numpa & "/" & dispnum2
                Else
                    dispnum = dispnum2
                End If
                Dim ipad, masksub As String
                If (myreader6(1) = "UA" Or myreader6(1) = "") Then
                    ipad = "Unassigned"
                Else
                    ipad = myreader6(1)
                End If

                Dim str_ipadd As String = dispnum + "_ipaddress:" + ipad
                lstdevconfdet.Items.Add(str_ipadd)


                If (myreader6(2) = "UA" Or myreader6(2) = "") Then
                    masksub = "Unassigned"
                Else
                    masksub = myreader6(2)
                End If
                Dim str_mask As String = dispnum + "_Subnetmask:" + masksub
                lstdevconfdet.Items.Add(str_mask)

            End If
        End While

        myreader6.Close()
    End Sub
    ''' <summary>
    ''' Adds each device hostname from the HostName row, using the same column ranges as the mapping
    ''' methods. Setting SelectedIndex to 0 raises the SelectedIndexChanged handler, and the list is
    ''' cleared afterwards so the caller can fill it.
    ''' </summary>
    Private Sub filldevin_combobox()
        Dim i, icnt As Integer
        icnt = 0
        i = 0
        Dim myreader1 As Data.OleDb.OleDbDataReader


        cmbodevlist.Items.Clear()
        Dim mycmd5 As New Data.OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", Connection)
        myreader1 = mycmd5.ExecuteReader
        myreader1.Read()
        icnt = myreader1.FieldCount


        If swvblestbl = "switchvariables" Then
            For i = 1 To icnt - 1
                Dim varvalue As String = myreader1(i)
                cmbodevlist.Items.Add((myreader1(i)))
            Next

        Else
            For i = 2 To icnt Step 2
                Dim varvalue As String = myreader1(i)
                cmbodevlist.Items.Add((myreader1(i)))
            Next

        End If
        myreader1.Close()
        cmbodevlist.SelectedIndex = 0 'displays the first hostname in the combobox

        lstdevconfdet.Items.Clear()
    End Sub
    ''' <summary>
    ''' Maps the hostname in the global device to its column name in deviceused. Only the
    ''' "switchvariables" branch also records prevdev and prevdevused.
    ''' </summary>
    Private Sub fetchhostnameforthe_device()
        'finds the hostname for the userselected device

        Dim i, icnt As Integer
        Dim myreader4 As Data.OleDb.OleDbDataReader
        Dim mycmd5 As New Data.OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", Connection)
        myreader4 = mycmd5.ExecuteReader
        myreader4.Read()


        icnt = myreader4.FieldCount
        'sets the device used value according to the userselected value
        If swvblestbl = "switchvariables" Then

            For i = 1 To icnt - 1
                If myreader4(i) = device Then
                    deviceused = myreader4.GetName(i)
                    prevdev = device
                    prevdevused = deviceused
                    Exit For
                End If
            Next

        Else

            For i = 2 To icnt Step 2
                If myreader4(i) = device Then
                    deviceused = myreader4.GetName(i)
                    Exit For
                End If
            Next
        End If

        myreader4.Close()
    End Sub
    'fetches the device index value from the table depending on the selected device and stores it

    Private Sub fetchdeviceindexfromtable()
        Dim devused_reader As Data.OleDb.OleDbDataReader
        Dim mycmd3 As New Data.OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
        mycmd3.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
        devused_reader = mycmd3.ExecuteReader
        If devused_reader.HasRows = True Then
            devused_reader.Read()
            dev_used_ind = devused_reader(0)
            device_cat = CStr(devused_reader(1))

        End If
        devused_reader.Close()
        If dev_used_ind = 3 Then 'if device is switch
            prompt = ":"
            prompt1 = device & ":"
        Else
            prompt = ">"
            prompt1 = device & ">"
        End If
    End Sub
    'it checks the coordinates in the table devicenames and then checks whether the screen is clicked 
    'within the coordinates range mentioned in the table
    ' and accordingly the Deviceid is fetched from the table
    Private Sub check_thecoordinatesin_devicenamestable(ByVal clickx As Single, ByVal clicky As Single)
        Dim leftvalue, topvalue As Single
        Dim imgname, hostname As String
        Dim myreader1 As Data.OleDb.OleDbDataReader
        Dim mycmd As New Data.OleDb.OleDbCommand("select * from devicenames", Connection)
        myreader1 = mycmd.ExecuteReader
        While myreader1.Read()
            leftvalue = CSng(myreader1(2))
            topvalue = CSng(myreader1(3))

            If clickx >= leftvalue And clickx <= leftvalue + 50 And clicky >= topvalue And clicky <= topvalue + 50 Then
                imgname = CStr(myreader1(1))
                dev_sel = functorethostname(imgname)
                proctoseldevandexit()
                Exit While
            End If
        End While
        myreader1.Close()
    End Sub


    ''' <summary>
    ''' Returns the HostName-row value of the column whose name equals the trimmed image name,
    ''' ignoring case. If no column matches, the input comes back unchanged.
    ''' </summary>
    Private Function functorethostname(ByVal imgname As String)
        Dim mytable1 As New DataTable

        'checks for the devicevariable in switchvariables table for the particular image id and 
        Dim myuadapter1 As New Data.OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'HostName' ", Connection)
        myuadapter1.Fill(mytable1)
        For Each dr As DataRow In mytable1.Rows
            For Each dc As DataColumn In mytable1.Columns
                If StrComp(dc.ColumnName, Trim(imgname), CompareMethod.Text) = 0 Then
                    'fetches the hostname value  of the device
                    imgname = dr(dc)
                    Exit For
                End If
            Next
        Next
        mytable1.Rows.Clear()
        Return imgname
    End Function
    'after the device is selected the form is closed so that user can start working with the selected ciscodevice/junos device
    Private Sub proctoseldevandexit()
        If dev_sel <> "" Then

            device = dev_sel
            fetchhostnameforthe_device()
            fetchdeviceindexfromtable()
            dev_select = True
            userpasscheck = False
            linepass = False
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
            startpmt = False
            blnselcloseclk = True
            blncloseclk = False
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Checks the devicenames rows in order and sets the default cursor on each miss. A hit later
    ''' in the table still ends with the hand cursor, built there from the Hand resource.
    ''' </summary>
    Private Sub check_thecoordinatesin_devicenamestable_inmousemove(ByVal clickx As Single, ByVal clicky As Single)
        'on mouse move checks the coordinates in the table devicenames 
        'and then checks whether the mouse move is inside the coordinates range mentioned in the table
        Dim leftvalue, topvalue As Single
        Dim imgname As String
        Dim myreader1 As Data.OleDb.OleDbDataReader
        Dim mycmd As New Data.OleDb.OleDbCommand("select * from devicenames", Connection)
        myreader1 = mycmd.ExecuteReader
        While myreader1.Read()
            leftvalue = CSng(myreader1(2))
            topvalue = CSng(myreader1(3))

            If clickx >= leftvalue And clickx <= leftvalue + 50 And clicky >= topvalue And clicky <= topvalue + 50 Then
                Dim ms As New System.IO.MemoryStream(My.Resources.Hand)
                DiagramPictureBox.Cursor = New Cursor(ms)
                Exit While
            Else

                DiagramPictureBox.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End While

        myreader1.Close()

    End Sub
    'reads the coordinates from txt file and stores it in table netdgm_devcoord

    Private Sub fetchdevcoord_savetotable()
        Dim strfield, strtable, valueline As String
        strfield = ""
        strtable = ""
        Dim strext As String
        Dim inde, intcnt, oleindex As Integer
        Dim arrfielddata() As String
        Dim i As Integer
        Dim myreader1 As Data.OleDb.OleDbDataReader
        Dim value As String
        Dim rowvalues As New System.Collections.Generic.List(Of Object)

        Dim testPath As String = gstrpath & expfilepath
        If System.IO.File.Exists(testPath) Then
            Dim fstream1 As New System.IO.FileStream(testPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim mstreamreader As New System.IO.StreamReader(fstream1)
            While mstreamreader.Peek <> -1

                valueline = mstreamreader.ReadLine()

                valueline = Trim(valueline)

                If valueline = "<img_coordinates>" Then
                    Exit While


                End If

            End While
            Dim mycmdtable1 As New Data.OleDb.OleDbCommand("select * from netdgm_devcoord", Connection)

            mycmdtable1.ExecuteNonQuery()
            myreader1 = mycmdtable1.ExecuteReader
            myreader1.Read()
            ' Column names and types are read from the reader's schema, so this works even when
            ' the table has no rows.
            Dim icnt As Integer = myreader1.FieldCount - 1
            ReDim arrfielddata(icnt)
            ' fetching the field values of the table and storing it in an array
            For i = 0 To icnt


                strfield = strfield & myreader1.GetName(i) & ","
                arrfielddata(i) = (myreader1.GetFieldType(i)).ToString


            Next

            ' Drops the trailing comma, so "a,b,c," becomes "a,b,c".
            strfield = Strings.Left(strfield, Len(strfield) - 1)
            myreader1.Close()

            intcnt = 0
            Dim mycmddel = New Data.OleDb.OleDbCommand("delete * from netdgm_devcoord", Connection)

            mycmddel.ExecuteNonQuery()

            While mstreamreader.Peek <> -1

                valueline = mstreamreader.ReadLine()

                valueline = Trim(valueline)
                If valueline = "" Then

                    Exit While


                ElseIf InStr(valueline, "EOR") = 1 Then ' checks for end of record, valueline starts with EOR
                    ' OleDb binds "?" placeholders by position, so the "@p" names do not matter;
                    ' only the order of rowvalues must follow strfield.
                    strtable = Strings.Left(strtable, Len(strtable) - 1)
                    Dim mycmd4 As New Data.OleDb.OleDbCommand("insert into netdgm_devcoord(" & strfield & ") values(" & strtable & ")", Connection)
                    For Each fieldvalue As Object In rowvalues
                        mycmd4.Parameters.AddWithValue("@p" & mycmd4.Parameters.Count, fieldvalue)
                    Next
                    mycmd4.ExecuteNonQuery()
                    strtable = ""
                    rowvalues.Clear()
                    intcnt = 0

                Else

                    ' intcnt picks the column type for the current line, so the n-th line of a
                    ' record is converted to the n-th column's type.
                    rowvalues.Add(coordfieldvalue(valueline, arrfielddata(intcnt)))

                    strtable = strtable & "?,"
                    intcnt = intcnt + 1

                End If

            End While

            mstreamreader.Close()
        End If

    End Sub

    'converts a value read from the coordinates file to the type of its table field
    Private Function coordfieldvalue(ByVal strvalue As String, ByVal strtype As String) As Object
        Dim fieldtype As Type = Type.GetType(strtype)
        If fieldtype Is Nothing OrElse fieldtype Is GetType(String) Then Return strvalue
        If strvalue = "" Then Return DBNull.Value
        Try
            Return Convert.ChangeType(strvalue, fieldtype, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As FormatException
            Return strvalue
        End Try
    End Function

    ''' <summary>
    ''' The flags are set before Close so that FormClosing takes its Close-button branch.
    ''' </summary>
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' The combo box holds hostnames, so device gets a hostname. The select flags are set even when
    ''' the text is empty, so the form then still closes as a selection and gblnnetdgmclose ends up
    ''' False.
    ''' </summary>
    Private Sub butselandexit_Click(sender As Object, e As EventArgs) Handles butselandexit.Click
        If cmbodevlist.Text <> "" Then
            device = cmbodevlist.Text
            Call fetchhostnameforthe_device()
            Call fetchdeviceindexfromtable()
            gblnnetdgmclose = False
            dev_select = True
            userpasscheck = False
            linepass = False
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
        End If

        blnselcloseclk = True
        blncloseclk = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' dev_sel is set to the hostname and then mapped to its column name; the mapping call also
    ''' clears the list. In the index 2 branch, fetch_ipaddandmaskfor_switch clears the list again,
    ''' so the header added here is replaced by its own.
    ''' </summary>
    Private Sub cmbodevlist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbodevlist.SelectedIndexChanged
        Dim devcatind As Integer
        dev_sel = cmbodevlist.Text

        procto_find_devselanddevhostname1() 'finds the hostname for the userselected device

        devcatind = functoret_deviceindex(dev_sel)
        If devcatind <> 2 Then
            procto_add_ipaddandmaskaddandintnametolistbox()
        Else
            lstdevconfdet.Items.Add(cmbodevlist.Text)
            fetch_ipaddandmaskfor_switch()
        End If

    End Sub

    ''' <summary>
    ''' The wheel goes to the focused control, so the panel takes focus when the mouse enters and
    ''' its MouseWheel handler can run.
    ''' </summary>
    Private Sub panelnetdgm_MouseEnter(sender As Object, e As EventArgs) Handles panelnetdgm.MouseEnter
        panelnetdgm.Focus()

    End Sub

    ''' <summary>
    ''' Each wheel event scrolls by 2 units and is clamped to the scroll bar's Minimum and Maximum.
    ''' </summary>
    Private Sub panelnetdgm_MouseWheel(sender As Object, e As MouseEventArgs) Handles panelnetdgm.MouseWheel
        'mouse wheel events for vertical scroll
        If e.Delta > 0 Then
            If panelnetdgm.VerticalScroll.Value - 2 >= panelnetdgm.VerticalScroll.Minimum Then panelnetdgm.VerticalScroll.Value -= 2 Else panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Minimum
        Else
            If panelnetdgm.VerticalScroll.Value + 2 <= panelnetdgm.VerticalScroll.Maximum Then panelnetdgm.VerticalScroll.Value += 2 Else panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Maximum
        End If


    End Sub

    ''' <summary>
    ''' Each Panel row in netdgm_devcoord gives its own box. With left 100, top 40, width 60 and
    ''' height 30, a press at (150, 65) hits. The seventh column names the device column, which
    ''' functorethostname turns into a hostname before selecting it. Any mouse button counts.
    ''' </summary>
    Private Sub DiagramPictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles DiagramPictureBox.MouseDown
        Dim clickx, clicky As Single
        Dim myreader3 As Data.OleDb.OleDbDataReader
        Dim imgpan, devnmval As String
        Dim leftvalue, topvalue, heightval, widthval As Single

        clickx = e.X
        clicky = e.Y

        Dim mycmd As New Data.OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", Connection)
        myreader3 = mycmd.ExecuteReader
        While myreader3.Read()
            leftvalue = myreader3("CtlLeft")
            topvalue = myreader3("CtlTop")
            heightval = myreader3("CtlHeight")
            widthval = myreader3("CtlWidth")
            If clickx >= leftvalue And clickx <= leftvalue + widthval And clicky >= topvalue And clicky <= topvalue + heightval Then
                imgpan = CStr(myreader3(6))
                dev_sel = functorethostname(imgpan)
                proctoseldevandexit()
                Exit While
            Else
                DiagramPictureBox.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End While

        myreader3.Close()
    End Sub

    ''' <summary>
    ''' Built once from the Hand resource and reused on every mouse move.
    ''' </summary>
    Private handcursor As Cursor
    Private Function gethandcursor() As Cursor
        If handcursor Is Nothing Then
            Dim ms As New System.IO.MemoryStream(My.Resources.Hand)
            handcursor = New Cursor(ms)
        End If
        Return handcursor
    End Function

    ''' <summary>
    ''' Queries the Panel regions on every move and shows the hand cursor while the pointer is
    ''' inside one, using the same bounds test as MouseDown.
    ''' </summary>
    Private Sub DiagramPictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles DiagramPictureBox.MouseMove
        Dim clickx, clicky As Single
        Dim myreader3 As Data.OleDb.OleDbDataReader

        Dim leftvalue, topvalue, heightval, widthval As Single
        clickx = e.X
        clicky = e.Y


        Dim mycmd As New Data.OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", Connection)
        myreader3 = mycmd.ExecuteReader
        While myreader3.Read()
            leftvalue = myreader3("CtlLeft")
            topvalue = myreader3("CtlTop")
            heightval = myreader3("CtlHeight")
            widthval = myreader3("CtlWidth")
            If clickx >= leftvalue And clickx <= leftvalue + widthval And clicky >= topvalue And clicky <= topvalue + heightval Then


                DiagramPictureBox.Cursor = gethandcursor()
                Exit While
            Else

                DiagramPictureBox.Cursor = System.Windows.Forms.Cursors.Default
            End If

        End While

        myreader3.Close()
    End Sub

End Class
