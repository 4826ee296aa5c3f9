' Edits one switch interface's settings in a dialog. On load it reads the interface's address,
' mask, loopback address, status, keepalive, bandwidth and clock rate from an OLE DB database
' through the shared connection con. Those lookups are keyed by the shared device name deviceused
' and interface name interface_type, and each dotted address is split into four per-octet text
' boxes. Every octet box follows one pattern: KeyPress admits only digits and control keys,
' TextChanged range-checks 0-255 at three characters and moves focus on, and KeyDown steps between
' boxes with the arrow keys. Entering a mask group fills a default classful mask from the first
' octet, and OK shows a notice and closes.
Imports System.Data.OleDb
Public Class frminterfacefeatureedit
    ''' <summary>
    ''' Interface address passed to the constructor. The literal "UA" means no address, which skips
    ''' filling the IP and mask boxes on load. This value is also the key for the status lookup in
    ''' fetch_interface_status.
    ''' </summary>
    Dim devipadd As String
    ''' <summary>
    ''' Interface mask passed to the constructor. It is shown only when devipadd is not "UA" and the
    ''' interface is not a loopback.
    ''' </summary>
    Dim devmaskadd As String
    ''' <summary>
    ''' InitializeComponent runs first so that the controls exist. Both strings are stored before
    ''' Load fires, because the Load handler reads them.
    ''' </summary>
    Public Sub New(ByVal intipadd As String, ByVal intmaskadd As String)
        InitializeComponent()
        devipadd = intipadd
        devmaskadd = intmaskadd
    End Sub
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the shared flag blnbutendis only when the close reason is UserClosing. That covers
    ''' the title-bar close button and, in WinForms, a call to Close such as the ones from Cancel
    ''' and OK. Closes for other reasons, such as Windows shutdown, leave the flag as it was.
    ''' </summary>
    Private Sub frminterfacefeatureedit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    ''' <summary>
    ''' Fills the dialog in a fixed order. First the default selection, then the gateway group (only
    ''' for dev_used_ind = 3), then the interface's own address, then the loopback address and the
    ''' per-interface settings. Each fetch opens and closes its own reader on con, so they do not
    ''' overlap.
    ''' </summary>
    Private Sub frminterfacefeatureedit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Setting index 0 requires cboipadd to hold at least one item; an empty list makes this
        ' assignment throw.
        cboipadd.SelectedIndex = 0
        ' The gateway label and group start hidden and become visible only for device kind 3. For
        ' every other kind the gateway boxes stay hidden and empty.
        lbldefgateway.Visible = False
        grpdefgateway.Visible = False
        If dev_used_ind = 3 Then
            lbldefgateway.Visible = True
            grpdefgateway.Visible = True
            fetch_defgatewayaddress()
        End If
        If devipadd <> "UA" Then
            ' The test is case-insensitive through UCase. For example, an interface named
            ' Loopback0 gives InStr 1, so its address stays out of the main IP boxes, while a name
            ' with no LOOPBACK text gives 0 and is shown.
            If InStr(UCase(interface_type), "LOOPBACK") = 0 Then
                dispipadd(devipadd)
                dispipmask(devmaskadd)
            End If
        End If
        ' Runs for every interface, loopback or not. The loopback group always shows the device's
        ' loopback entry, if one exists.
        fetch_loopbackadress()
        fetch_interface_status()
        fetch_encap_type()
        fetch_bandwidthforinterface()
        fetch_keepalives()
        fetch_clockrate_forinterface()
        ' The caption uses interfacetype_wizard, a shared value separate from the interface_type
        ' used as the query key.
        Me.Text = "Interface Feature Edit Dialog - " & interfacetype_wizard
        txtipadd1.Focus()
    End Sub
    ''' <summary>
    ''' Joins int_device to int_det on int_index = ref, filtered by device and interface name, and
    ''' reads the keepalive column of the first row. The box stays empty when no row matches or when
    ''' the stored text is the marker "Not Set".
    ''' </summary>
    Private Sub fetch_keepalives()
        Dim configcmd As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT int_det.keepalive FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        ' OLE DB binds ? placeholders by position, not by name, so these AddWithValue calls must
        ' stay in the same order as the placeholders. If(x, "") sends an empty string instead of
        ' Nothing when a shared name is unset, which simply matches no row.
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("int_name", If(interface_type, ""))
        Dim dbRd As OleDbDataReader = cmd.ExecuteReader
        If dbRd.HasRows Then
            dbRd.Read()
            ' The column value is converted to String here. A DBNull in the column makes that
            ' conversion throw rather than leave the box empty.
            configcmd = dbRd.Item(0)
        End If
        dbRd.Close()
        ' Any stored value other than the marker is shown as-is, including an empty string.
        If configcmd <> "Not Set" Then
            txtkeepalives.Text = configcmd
        End If
    End Sub
    ''' <summary>
    ''' Same join and filter as fetch_keepalives, reading the bandwidth column instead. A missing
    ''' row and the "Not Set" marker both leave txtbandwidth blank. A stored number such as 1544 is
    ''' shown as the text "1544".
    ''' </summary>
    Private Sub fetch_bandwidthforinterface()
        Dim configcmd As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT int_det.bandwidth FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("int_name", If(interface_type, ""))
        Dim dbRd As OleDbDataReader = cmd.ExecuteReader
        If dbRd.HasRows Then
            dbRd.Read()
            ' Only the first matching row is read, even if the join returns several for the same
            ' device and interface.
            configcmd = dbRd.Item(0)
        End If
        dbRd.Close()
        If configcmd <> "Not Set" Then
            txtbandwidth.Text = configcmd
        End If

    End Sub
    ''' <summary>
    ''' Same query shape as the keepalive and bandwidth fetches, reading clock_rate. "Not Set" or no
    ''' row leaves txtclockrate blank.
    ''' </summary>
    Private Sub fetch_clockrate_forinterface()
        Dim configcmd As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT int_det.clock_rate FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("int_name", If(interface_type, ""))
        Dim dbRd As OleDbDataReader = cmd.ExecuteReader
        If dbRd.HasRows Then
            dbRd.Read()
            configcmd = dbRd.Item(0)
        End If
        dbRd.Close()
        If configcmd <> "Not Set" Then
            txtclockrate.Text = configcmd
        End If

    End Sub
    ''' <summary>
    ''' Resolves the device's index first, then reads ip and mask from the table named in swiptbl.
    ''' It takes the first row of that device whose interface name starts with loopback. The address
    ''' and the mask are tested separately, so one can be shown without the other. The empty string
    ''' and "UA" both count as no value.
    ''' </summary>
    Private Sub fetch_loopbackadress()
        Dim devindex As Integer = functoret_devindex()
        Dim cmd As OleDbCommand
        Dim dbrd As OleDbDataReader
        Dim loopadd As String = ""
        Dim loopmaskadd As String = ""
        ' The table name and devindex are concatenated into the SQL text, because an OLE DB
        ' parameter cannot stand for a table name. Only the interface-name pattern is a fixed
        ' literal.
        cmd = New OleDbCommand("select ip,mask from " & swiptbl & " where ref=" & devindex & " and int_name like 'loopback%'", con)
        dbrd = cmd.ExecuteReader
        If dbrd.HasRows Then
            dbrd.Read()
            ' Both columns are converted to String; a DBNull in either one throws here.
            loopadd = dbrd.Item(0)
            loopmaskadd = dbrd.Item(1)
        End If
        dbrd.Close()
        If loopadd <> "" And loopadd <> "UA" Then
            disploopbackadd(loopadd)
        End If
        If loopmaskadd <> "" And loopmaskadd <> "UA" Then
            disploopbackmaskadd(loopmaskadd)
        End If
    End Sub
    ''' <summary>
    ''' Reads the variables table, whose columns are compared by name with device names. In the row
    ''' whose Config_Variable is default_gateway, it scans the columns for one named deviceused and
    ''' takes that cell as the gateway.
    ''' </summary>
    Private Sub fetch_defgatewayaddress()
        Dim fromdb As String = ""
        Dim frmdbval As String = ""
        Dim dtable As DataTable = New DataTable
        Dim dadapter As OleDbDataAdapter
        dadapter = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", con)
        dadapter.Fill(dtable)
        For Each dtr As DataRow In dtable.Rows
            For Each dc As DataColumn In dtable.Columns
                fromdb = dc.ColumnName
                ' CompareMethod.Text makes the column-name match ignore case, so a column named
                ' SW1 matches a deviceused of sw1.
                If StrComp(fromdb, deviceused, CompareMethod.Text) = 0 Then

                    frmdbval = dtr(dc)
                    ' Stops scanning columns once this device's column is found.
                    Exit For
                End If
            Next
            ' This outer Exit For means only the first default_gateway row is examined. With no
            ' such row, frmdbval stays empty and nothing is displayed.
            Exit For
        Next
        ' Four values mean no gateway: empty, UA, NA and Unassigned. Anything else is split into
        ' the gateway boxes.
        If frmdbval <> "" And frmdbval <> "UA" And frmdbval <> "NA" And frmdbval <> "Unassigned" Then
            disp_defgatewayipadd(frmdbval)
        End If

    End Sub
    Private Sub disp_defgatewayipadd(ByVal strdefgatewayipadd As String)
        Dim pcdefgateip() As String
        pcdefgateip = Split(strdefgatewayipadd, ".")
        If UBound(pcdefgateip) > 0 Then
            txtdefgate1.Text = pcdefgateip(0)
            txtdefgate2.Text = pcdefgateip(1)
            txtdefgate3.Text = pcdefgateip(2)
            txtdefgate4.Text = pcdefgateip(3)
        End If
    End Sub
    ''' <summary>
    ''' Runs the device and interface join with SELECT * and reads the first row's column at
    ''' position 11. That position follows the combined column order of int_device followed by
    ''' int_det, so adding or reordering columns in either table changes which field is read.
    ''' </summary>
    Private Sub fetch_encap_type()
        Dim configcmd As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("int_name", If(interface_type, ""))
        Dim dbRd As OleDbDataReader = cmd.ExecuteReader

        If dbRd.HasRows Then
            dbRd.Read()
            configcmd = dbRd.Item(11)
        End If
        dbRd.Close()

    End Sub
    ''' <summary>
    ''' Finds the interface row by its address within this device and maps the Boolean int_status to
    ''' the combo text Enable or Disable. When no row matches, intstatusdb keeps its default of
    ''' False, so the combo shows Disable.
    ''' </summary>
    Private Sub fetch_interface_status()
        Dim cmd As OleDbCommand
        Dim dbrd As OleDbDataReader
        Dim intstatusdb As Boolean
        Dim devindex As Integer = functoret_devindex()
        ' The address goes in as a positional ? parameter, while the device index is concatenated
        ' as a number into the same WHERE clause.
        cmd = New OleDbCommand("select int_status from " & swiptbl & " where ip=? and ref=" & devindex & "", con)
        cmd.Parameters.AddWithValue("ip", If(devipadd, ""))
        dbrd = cmd.ExecuteReader
        If dbrd.HasRows Then
            dbrd.Read()
            intstatusdb = dbrd.Item(0)
        End If
        ' The reader is still open here and is closed only after the combo is set; no other query
        ' runs in between.
        If intstatusdb Then
            cbointstatus.Text = "Enable"
        Else
            cbointstatus.Text = "Disable"
        End If
        dbrd.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first device row whose dev_name equals deviceused. The
    ''' loopback and status lookups use this as the device index. If no row matches, the function's
    ''' return variable is never assigned, so it returns 0, the Integer default.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT * from " & swdevtbl & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        Dim dbrd As OleDbDataReader = cmd.ExecuteReader
        If dbrd.HasRows Then
            dbrd.Read()
            ' Relies on the index being the first column of the devices table, because the query
            ' selects every column.
            functoret_devindex = dbrd.Item(0)
        End If
        dbrd.Close()
    End Function
    Private Sub dispipadd(ByVal pcipadd As String)
        Dim pcip() As String
        pcip = Split(pcipadd, ".")
        If UBound(pcip) > 0 Then
            txtipadd1.Text = pcip(0)
            txtipadd2.Text = pcip(1)
            txtipadd3.Text = pcip(2)
            txtipadd4.Text = pcip(3)
        End If
    End Sub
    ''' <summary>
    ''' Same split as dispipadd, into the four loopback address boxes. A text with no dot leaves
    ''' them unchanged.
    ''' </summary>
    Private Sub disploopbackadd(ByVal pcipadd As String)
        Dim pcip() As String
        pcip = Split(pcipadd, ".")
        If UBound(pcip) > 0 Then
            txtloopback1.Text = pcip(0)
            txtloopback2.Text = pcip(1)
            txtloopback3.Text = pcip(2)
            txtloopback4.Text = pcip(3)
        End If
    End Sub
    Private Sub disploopbackmaskadd(ByVal pcipadd As String)
        Dim pcip() As String
        pcip = Split(pcipadd, ".")
        If UBound(pcip) > 0 Then
            txtloopbacksubmask1.Text = pcip(0)
            txtloopbacksubmask2.Text = pcip(1)
            txtloopbacksubmask3.Text = pcip(2)
            txtloopbacksubmask4.Text = pcip(3)
        End If
    End Sub
    Private Sub dispipmask(ByVal pcmaskadd As String)
        Dim pcmask() As String
        pcmask = Split(pcmaskadd, ".")
        If UBound(pcmask) > 0 Then
            txtsubnetmask1.Text = pcmask(0)
            txtsubnetmask2.Text = pcmask(1)
            txtsubnetmask3.Text = pcmask(2)
            txtsubnetmask4.Text = pcmask(3)
        End If
    End Sub

    ''' <summary>
    ''' OK neither validates nor saves anything. It shows a notice and closes the dialog, which then
    ''' runs the FormClosing handler.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        MsgBox("This feature is not available in demo version", MsgBoxStyle.OkOnly, "SwitchSimulator")
        Me.Close()
    End Sub
    Private Function validateipaddandmask(ByVal cmdval As String) As Boolean
        Dim allipmaskval() As String
        Dim cursor As Integer
        If InStr(cmdval, "/") > 0 Then
            Return False
        Else
            If condto_check_aplphanumeric(cmdval) <> True Then
                Return False
            End If
            allipmaskval = Split(cmdval, ".")
            Dim ubdval As Integer = UBound(allipmaskval)
            If ubdval = 3 Then
                For cursor = 0 To ubdval
                    ' The result is reset to False for every part and set True only after that
                    ' part passes. Any early exit therefore returns False, and True survives only
                    ' when all four parts pass.
                    validateipaddandmask = False
                    If allipmaskval(cursor) <> "" Then
                        ' Every character has already been checked as a digit or a dot, and empty
                        ' parts are caught above, so CDbl only meets runs of digits here.
                        If CDbl(allipmaskval(cursor)) >= 0 And CDbl(allipmaskval(cursor)) <= 255 Then
                            validateipaddandmask = True
                        Else
                            validateipaddandmask = False
                            Exit Function
                        End If
                    Else
                        validateipaddandmask = False
                        Exit Function
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Walks the text one character at a time and returns True only if every character is an ASCII
    ''' digit (codes 48 to 57) or a dot (46). An empty string never enters the loop and returns
    ''' False. Example: "10.0.a" fails at a, whose code is 97.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        Dim restcmdval As String
        Dim cursor As Integer
        Dim onechar As String
        Dim asciivalue As Integer
        condto_check_aplphanumeric = False
        restcmdval = cmdval

        For cursor = 1 To Microsoft.VisualBasic.Len(cmdval)
            onechar = Microsoft.VisualBasic.Left(restcmdval, 1)
            asciivalue = Microsoft.VisualBasic.Asc(onechar)
            If (asciivalue >= 48 And asciivalue <= 57) Or asciivalue = 46 Then
                condto_check_aplphanumeric = True
            Else
                condto_check_aplphanumeric = False
                Exit Function
            End If

            ' Drops the character just checked, so that Left(...,1) on the next pass sees the
            ' following character.
            restcmdval = Microsoft.VisualBasic.Right(restcmdval, Microsoft.VisualBasic.Len(restcmdval) - 1)
        Next
    End Function
    ''' <summary>
    ''' Reports whether an address is already used elsewhere, checking three places. The first is
    ''' interface rows of other devices, joined through dev_no = ref. The second is the
    ''' FastEthernet1_ip_address variable row, in any column other than this device's. The third is
    ''' any subint_ip in the table named by frmaptble. A hit in any one of them returns True.
    ''' </summary>
    Private Function check_iprepeatfuncfor_loopbackaddress(ByVal iploopbackadd As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dbrd As OleDbDataReader
        ' This local Integer shadows the InStr function within this method. It counts interface
        ' rows that carry the address and belong to a device other than deviceused.
        Dim instr As Integer
        Dim dadapter As OleDbDataAdapter

        Dim dataread As String
        Dim dtable As DataTable = New DataTable

        cmd = New OleDbCommand("SELECT [" & swdevtbl & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[int_name] FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref] where ip = ?", con)
        cmd.Parameters.AddWithValue("ip", If(iploopbackadd, ""))
        dbrd = cmd.ExecuteReader
        instr = 0

        While dbrd.Read
            ' Rows of the current device are not counted, so an address used only by this device
            ' is not reported as a repeat through this source.
            If dbrd.Item(0) <> deviceused Then
                instr = instr + 1
            End If
        End While
        dbrd.Close()

        dadapter = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dadapter.Fill(dtable)
        ' The function's own name holds the variables-table result until the combined decision at
        ' the end.
        check_iprepeatfuncfor_loopbackaddress = False
        For Each dtr As DataRow In dtable.Rows
            For Each dc As DataColumn In dtable.Columns
                dataread = dtr(dc)
                ' CompareMethod.Text skips this device's column regardless of letter case,
                ' matching the way fetch_defgatewayaddress finds it.
                If dataread = iploopbackadd And StrComp(dc.ColumnName, deviceused, CompareMethod.Text) <> 0 Then
                    check_iprepeatfuncfor_loopbackaddress = True
                    Exit For
                End If
            Next
            ' Only the first FastEthernet1_ip_address row is scanned.
            Exit For
        Next

        cmd = New OleDbCommand("SELECT subint_ip from " & frmaptble & " ", con)
        dbrd = cmd.ExecuteReader
        Dim checkval As Boolean = False
        While dbrd.Read
            ' Stops at the first subint_ip equal to the address. Exit While leaves the reader open
            ' until the Close just after the loop.
            If dbrd.Item(0) = iploopbackadd Then
                checkval = True
                Exit While
            End If
        End While
        dbrd.Close()

        ' Any one of the three sources is enough. Example: no other device uses the address and no
        ' variable cell matches, but one subint_ip does, so the result is True.
        If instr >= 1 Or check_iprepeatfuncfor_loopbackaddress = True Or checkval = True Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Checks the keepalive, bandwidth and clock rate boxes in that order, skipping any that is
    ''' empty. The first bad value shows a message and returns False; a range error also clears and
    ''' focuses that box. It returns True when every filled box passes. Example: a clock rate of 200
    ''' is all digits, then fails the lower bound of 300.
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        validateipmaskdefgateway = True
        If txtkeepalives.Text <> "" Then
            If condtocheck_numeric(txtkeepalives.Text) = False Then
                MsgBox("Please enter valid keepalive timer", MsgBoxStyle.OkOnly, "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function
            Else
                ' No lower-bound test is needed, because condtocheck_numeric admits digits only
                ' and Val cannot be negative. Example: 3601 is rejected, 3600 is accepted.
                If (Val(txtkeepalives.Text) > 3600) Then
                    validateipmaskdefgateway = False
                    MsgBox("keepalive must be between 0 to 3600", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtkeepalives.Text = ""
                    txtkeepalives.Focus()
                    Exit Function
                End If

            End If
        End If
        If txtbandwidth.Text <> "" Then
            If condtocheck_numeric(txtbandwidth.Text) = False Then
                MsgBox("Please enter valid bandwidth", MsgBoxStyle.OkOnly, "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function
            Else
                ' After the digits-only check, the < 0 branch cannot be taken, so only the upper
                ' limit of 44736 applies here.
                If (Val(txtbandwidth.Text) < 0) Or (Val(txtbandwidth.Text) > 44736) Then
                    validateipmaskdefgateway = False
                    MsgBox("Bandwidth value must be between 0 to 44376", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtbandwidth.Text = ""
                    txtbandwidth.Focus()
                    Exit Function
                End If

            End If
        End If
        If txtclockrate.Text <> "" Then
            If condtocheck_numeric(txtclockrate.Text) = False Then
                MsgBox("Please enter valid clockrate", MsgBoxStyle.OkOnly, "CYDEVEX")
                validateipmaskdefgateway = False
                Exit Function

            Else
                ' Both ends matter here: 300 and 8000000 are accepted, while 299 and 8000001 are
                ' cleared.
                If (Val(txtclockrate.Text) < 300) Or (Val(txtclockrate.Text) > 8000000) Then
                    validateipmaskdefgateway = False
                    MsgBox("Clockrate value must be between 300 to 8000000", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtclockrate.Text = ""
                    txtclockrate.Focus()
                    Exit Function
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same character walk as condto_check_aplphanumeric, without the dot. It returns True only for
    ''' a non-empty string of ASCII digits. Example: "64" passes, while "6.4" and "" fail.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim restcmdval As String
        Dim cursor As Integer
        Dim onechar As String
        Dim asciivalue As Integer
        condtocheck_numeric = False
        restcmdval = cmdval
        For cursor = 1 To Microsoft.VisualBasic.Len(cmdval)
            onechar = Microsoft.VisualBasic.Left(restcmdval, 1)
            asciivalue = Microsoft.VisualBasic.Asc(onechar)
            If (asciivalue >= 48 And asciivalue <= 57) Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit Function
            End If
            restcmdval = Microsoft.VisualBasic.Right(restcmdval, Microsoft.VisualBasic.Len(restcmdval) - 1)
        Next
    End Function

    ''' <summary>
    ''' Right arrow jumps to the next octet. The first box handles only Right, since no box comes
    ''' before it.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Swallows any key that is neither a digit nor a control key such as Backspace, so a dot or a
    ''' letter cannot be typed. Text pasted into the box does not pass through this filter.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Fires on every change but acts only at three or more characters. An in-range value advances
    ''' focus; otherwise it warns, clears and refocuses. Example: typing 2, 5, 6 gives "256" on the
    ''' third key, and Val 256 is above 255, so the box is cleared. The clear re-enters this handler
    ''' with length 0, which does nothing.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If (Len(txtipadd1.Text) >= 3) Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Middle octet: Right goes forward and Left goes back, so the arrow keys walk the whole
    ''' address.
    ''' </summary>
    Private Sub txtipadd2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub
    Private Sub txtipadd2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same three-digit check as the first octet, moving on to the third box.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If (Len(txtipadd2.Text) >= 3) Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
            End If
        End If
    End Sub

    Private Sub txtipadd3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtipadd2.Focus()
        End If
    End Sub
    Private Sub txtipadd3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If (Len(txtipadd3.Text) >= 3) Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd3.Text = ""
                txtipadd3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right arrow from the last address octet enters the first mask box, whose GotFocus handler
    ''' may fill in a default mask.
    ''' </summary>
    Private Sub txtipadd4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtipadd3.Focus()
        End If
        If e.KeyCode = Keys.Right Then
            txtsubnetmask1.Focus()
        End If
    End Sub
    Private Sub txtipadd4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' A valid third digit moves focus into the mask group, which runs txtsubnetmask1_GotFocus and
    ''' its classful default.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If (Len(txtipadd4.Text) >= 3) Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtsubnetmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        End If
    End Sub

    Private Sub txtsubnetmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.GotFocus
        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtipadd3.Text = "" Then
            txtipadd3.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtipadd4.Text <> "" Then
            Dim pcipadd As String
            Dim pcip() As String

            pcipadd = txtipadd1.Text
            ' The box admits digits only, so Split yields a single part and pcip(0) is the whole
            ' first octet.
            pcip = Split(pcipadd, ".")
            If CDbl(pcip(0)) >= 0 And CDbl(pcip(0)) <= 127 Then
                ' The Integer is converted to its text, so 255 becomes "255". That three-character
                ' text fires txtsubnetmask1_TextChanged, which asks for focus on txtsubnetmask2.
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 0
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf CDbl(pcip(0)) >= 128 And CDbl(pcip(0)) <= 191 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf CDbl(pcip(0)) >= 192 And CDbl(pcip(0)) <= 223 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 255
                txtsubnetmask4.Text = 0
            End If
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The first mask box has no Left handler, so Left does not lead back to the address octets.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same 0-255 check as the address octets; a valid three-digit value moves on to the second
    ''' mask box.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.TextChanged
        If (Len(txtsubnetmask1.Text) >= 3) Then
            If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
                txtsubnetmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtsubnetmask1.Text = ""
                txtsubnetmask1.Focus()
            End If
        End If
    End Sub

    Private Sub txtsubnetmask2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask3.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtsubnetmask1.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtsubnetmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask2.TextChanged
        If (Len(txtsubnetmask2.Text) >= 3) Then
            If Val(txtsubnetmask2.Text) >= 0 And Val(txtsubnetmask2.Text) <= 255 Then
                txtsubnetmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtsubnetmask2.Text = ""
                txtsubnetmask2.Focus()
            End If
        End If
    End Sub

    Private Sub txtsubnetmask3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask4.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtsubnetmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask3.TextChanged
        If (Len(txtsubnetmask3.Text) >= 3) Then
            If Val(txtsubnetmask3.Text) >= 0 And Val(txtsubnetmask3.Text) <= 255 Then
                txtsubnetmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtsubnetmask3.Text = ""
                txtsubnetmask3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The last mask box handles only Left. Leaving it is done through the TextChanged jump to OK
    ''' or through Tab.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubnetmask3.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Three valid digits in the final mask octet jump straight to the OK button.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask4.TextChanged
        If (Len(txtsubnetmask4.Text) >= 3) Then
            If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtsubnetmask4.Text = ""
                txtsubnetmask4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loopback octets use the same digit filter, range check and arrow navigation as the address
    ''' boxes, ending at the loopback mask group.
    ''' </summary>
    Private Sub txtloopback1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback2.Focus()
        End If
    End Sub
    Private Sub txtloopback1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' A first loopback octet of 300 is over 255, so the box is cleared and keeps focus.
    ''' </summary>
    Private Sub txtloopback1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback1.TextChanged
        If (Len(txtloopback1.Text) >= 3) Then
            If Val(txtloopback1.Text) >= 0 And Val(txtloopback1.Text) <= 255 Then
                txtloopback2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopback1.Text = ""
                txtloopback1.Focus()
            End If
        End If
    End Sub

    Private Sub txtloopback2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback3.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtloopback1.Focus()
        End If
    End Sub
    Private Sub txtloopback2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtloopback2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback2.TextChanged
        If (Len(txtloopback2.Text) >= 3) Then
            If Val(txtloopback2.Text) >= 0 And Val(txtloopback2.Text) <= 255 Then
                txtloopback3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopback2.Text = ""
                txtloopback2.Focus()
            End If
        End If
    End Sub

    Private Sub txtloopback3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback4.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtloopback2.Focus()
        End If
    End Sub
    Private Sub txtloopback3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtloopback3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback3.TextChanged
        If (Len(txtloopback3.Text) >= 3) Then
            If Val(txtloopback3.Text) >= 0 And Val(txtloopback3.Text) <= 255 Then
                txtloopback4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopback3.Text = ""
                txtloopback3.Focus()
            End If
        End If
    End Sub
    Private Sub txtloopback4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtloopback3.Focus()
        End If
    End Sub
    Private Sub txtloopback4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' A valid third digit enters the loopback mask boxes, whose GotFocus handler checks these four
    ''' boxes and fills a default mask.
    ''' </summary>
    Private Sub txtloopback4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback4.TextChanged
        If (Len(txtloopback4.Text) >= 3) Then
            If Val(txtloopback4.Text) >= 0 And Val(txtloopback4.Text) <= 255 Then
                txtloopbacksubmask1.Focus()

            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopback4.Text = ""
                txtloopback4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gateway octets follow the same pattern; they are visible only when dev_used_ind is 3.
    ''' </summary>
    Private Sub txtdefgate1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same three-digit 0-255 check, moving on to the second gateway octet.
    ''' </summary>
    Private Sub txtdefgate1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate1.TextChanged
        If (Len(txtdefgate1.Text) >= 3) Then
            If Val(txtdefgate1.Text) >= 0 And Val(txtdefgate1.Text) <= 255 Then
                txtdefgate2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate1.Text = ""
                txtdefgate1.Focus()
            End If
        End If
    End Sub

    Private Sub txtdefgate2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate3.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtdefgate1.Focus()
        End If
    End Sub
    Private Sub txtdefgate2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtdefgate2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate2.TextChanged
        If (Len(txtdefgate2.Text) >= 3) Then
            If Val(txtdefgate2.Text) >= 0 And Val(txtdefgate2.Text) <= 255 Then
                txtdefgate3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate2.Text = ""
                txtdefgate2.Focus()
            End If
        End If
    End Sub

    Private Sub txtdefgate3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate4.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtdefgate3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate3.TextChanged
        If (Len(txtdefgate3.Text) >= 3) Then
            If Val(txtdefgate3.Text) >= 0 And Val(txtdefgate3.Text) <= 255 Then
                txtdefgate4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate3.Text = ""
                txtdefgate3.Focus()
            End If
        End If
    End Sub

    Private Sub txtdefgate4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdefgate3.Focus()
        End If
        ' Right arrow from the last gateway box goes to the loopback mask group, whose GotFocus
        ' then checks the loopback address boxes rather than the gateway.
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask1.Focus()
        End If
    End Sub
    Private Sub txtdefgate4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' A valid third digit in the last gateway octet jumps straight to OK.
    ''' </summary>
    Private Sub txtdefgate4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate4.TextChanged
        If (Len(txtdefgate4.Text) >= 3) Then
            If Val(txtdefgate4.Text) >= 0 And Val(txtdefgate4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate4.Text = ""
                txtdefgate4.Focus()
            End If
        End If
    End Sub
    Private Sub txtloopbacksubmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask1.GotFocus
        If txtloopback1.Text = "" Then
            txtloopback1.Focus()
            MsgBox("invalid loopback address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtloopback2.Text = "" Then
            txtloopback2.Focus()
            MsgBox("invalid loopback address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtloopback3.Text = "" Then
            txtloopback3.Focus()
            MsgBox("invalid loopback address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtloopback4.Text = "" Then
            txtloopback4.Focus()
            MsgBox("invalid loopback address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
        ElseIf txtloopback4.Text <> "" Then
            Dim pcipadd As String
            Dim pcip() As String

            ' Only the first loopback octet decides the default mask; the other three are checked
            ' just for being non-empty.
            pcipadd = txtloopback1.Text
            pcip = Split(pcipadd, ".")
            If CDbl(pcip(0)) >= 0 And CDbl(pcip(0)) <= 127 Then
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 0
                txtloopbacksubmask3.Text = 0
                txtloopbacksubmask4.Text = 0
            ElseIf CDbl(pcip(0)) >= 128 And CDbl(pcip(0)) <= 191 Then
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 255
                txtloopbacksubmask3.Text = 0
                txtloopbacksubmask4.Text = 0
            ElseIf CDbl(pcip(0)) >= 192 And CDbl(pcip(0)) <= 223 Then
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 255
                txtloopbacksubmask3.Text = 255
                txtloopbacksubmask4.Text = 0
            End If
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The first loopback mask box handles only Right, matching the other first octets.
    ''' </summary>
    Private Sub txtloopbacksubmask1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask2.Focus()
        End If
    End Sub
    Private Sub txtloopbacksubmask1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same 0-255 check; the default mask text 255 written by GotFocus also passes through here and
    ''' advances focus.
    ''' </summary>
    Private Sub txtloopbacksubmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask1.TextChanged
        If (Len(txtloopbacksubmask1.Text) >= 3) Then
            If Val(txtloopbacksubmask1.Text) >= 0 And Val(txtloopbacksubmask1.Text) <= 255 Then
                txtloopbacksubmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopbacksubmask1.Text = ""
                txtloopbacksubmask1.Focus()
            End If
        End If
    End Sub

    Private Sub txtloopbacksubmask2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask3.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtloopbacksubmask1.Focus()
        End If
    End Sub
    Private Sub txtloopbacksubmask2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtloopbacksubmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask2.TextChanged
        If (Len(txtloopbacksubmask2.Text) >= 3) Then
            If Val(txtloopbacksubmask2.Text) >= 0 And Val(txtloopbacksubmask2.Text) <= 255 Then
                txtloopbacksubmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopbacksubmask2.Text = ""
                txtloopbacksubmask2.Focus()
            End If
        End If
    End Sub

    Private Sub txtloopbacksubmask3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask4.Focus()
        End If
        If e.KeyCode = Keys.Left Then
            txtloopbacksubmask2.Focus()
        End If
    End Sub
    Private Sub txtloopbacksubmask3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    Private Sub txtloopbacksubmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask3.TextChanged
        If (Len(txtloopbacksubmask3.Text) >= 3) Then
            If Val(txtloopbacksubmask3.Text) >= 0 And Val(txtloopbacksubmask3.Text) <= 255 Then
                txtloopbacksubmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopbacksubmask3.Text = ""
                txtloopbacksubmask3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The last loopback mask box handles only Left; moving on is done through its TextChanged jump
    ''' to OK.
    ''' </summary>
    Private Sub txtloopbacksubmask4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtloopbacksubmask3.Focus()
        End If
    End Sub
    Private Sub txtloopbacksubmask4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Three valid digits in the final loopback mask octet move focus to OK.
    ''' </summary>
    Private Sub txtloopbacksubmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask4.TextChanged
        If (Len(txtloopbacksubmask4.Text) >= 3) Then
            If Val(txtloopbacksubmask4.Text) >= 0 And Val(txtloopbacksubmask4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtloopbacksubmask4.Text = ""
                txtloopbacksubmask4.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancelling every key press stops typing into the status combo. Its value comes from list
    ''' selection or from fetch_interface_status.
    ''' </summary>
    Private Sub cbointstatus_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointstatus.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Same key block for cboipadd, so its value can only be chosen from the list, starting at
    ''' index 0 set in Load.
    ''' </summary>
    Private Sub cboipadd_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboipadd.KeyPress
        e.Handled = True
    End Sub
End Class
