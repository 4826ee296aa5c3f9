' Shows and edits the settings of one network interface on the current device, reading them from a
' configuration text file and from database tables. The constructor stores the interface name, and
' the Load handler uses it with the shared device name to set which controls are enabled. It then
' fills the speed list, applies settings from the device's block in the file, and finally
' overwrites the address and bandwidth with database rows, so a later source wins for the same
' box. Key handlers limit what can be typed, and the address boxes pass focus along once a value
' reaches three digits. The OK button stores nothing; it shows a message and closes.
Imports System.Data.OleDb
Imports System.Net.Sockets
Public Class frminterfaceipconfiguration
    ''' <summary>
    ''' Interface name given to the constructor. It is the key for file block matching and for every
    ''' database lookup, which pass it as "" when it is Nothing, and it is also tested for
    ''' substrings such as "fxp0", "me0" and "se".
    ''' </summary>
    Private strinterfacetype As String

    Sub New(ByVal strinttype As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strinterfacetype = strinttype
    End Sub

    ''' <summary>
    ''' Lets through only digits and control characters such as Backspace, so editing still works
    ''' while letters and dots are dropped.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Checks the octet only once it has three characters, since shorter values may still grow. For
    ''' example "192" moves focus to the second octet, while "300" shows a message and clears the
    ''' box. Clearing raises TextChanged again with length 0, which does nothing. Values loaded from
    ''' the file or database also pass through here and move focus the same way.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd1.Text = ""
                txtipadd1.Focus()
            End If
        Else
        End If
    End Sub

    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
        End If
    End Sub

    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
        End If
    End Sub

    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
        End If
    End Sub


    ''' <summary>
    ''' Same check as the first octet; a valid three-digit value moves focus to the third octet.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd2.Text = ""
                txtipadd2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same check; a valid three-digit value moves focus to the fourth octet.
    ''' </summary>
    Private Sub txtipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd3.Text = ""
                txtipadd3.Focus()
            End If
        Else
        End If
    End Sub

    Private Sub butcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Saves nothing from the form; it only shows the message and closes.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butok.Click

        MsgBox("You must have full version to run this feature")
        Me.Close()

    End Sub


    ''' <summary>
    ''' Checks the txtupholdtime box with number_check, then compares the identifier_value argument
    ''' with 0 to 65534, which VB converts to a number for the comparison. The function has no
    ''' declared type, so it returns Object; when the check passes but the value is out of range,
    ''' neither branch assigns and the result stays Nothing.
    ''' </summary>
    Private Function checkforholdtime(ByVal identifier_value As String)
        If number_check(txtupholdtime.Text) = True Then
            If identifier_value >= 0 And identifier_value <= 65534 Then
                checkforholdtime = True
            End If
        Else
            checkforholdtime = False
        End If
    End Function

    ''' <summary>
    ''' Returns True when another record in interface_details_temp already has this IP. A row counts
    ''' when its interface name differs or its device number differs, so the interface's own row on
    ''' this device is not a repeat.
    ''' </summary>
    Private Function checkiprepeat(ByVal stripadd As String) As Boolean
        Dim cmd As OleDbCommand
        Dim intdevnumber As Integer
        Dim rdr As OleDbDataReader
        intdevnumber = function_toretdevicenumber(system_device)

        ' OleDb binds "?" markers by position, not by name, so the two AddWithValue calls must
        ' stay in the order of the markers: IP first, then interface name. The device number is
        ' joined into the text directly.
        cmd = New OleDbCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> " & intdevnumber & ") ", Connection)
        cmd.Parameters.AddWithValue("@interface_ip", If(stripadd, ""))
        cmd.Parameters.AddWithValue("@interface_name", If(strinterfacetype, ""))
        rdr = cmd.ExecuteReader
        checkiprepeat = False
        If rdr.HasRows Then
            rdr.Read()
            checkiprepeat = True
        End If
        rdr.Close()

    End Function

    ''' <summary>
    ''' Accepts only numeric text from 1 to 255 inclusive; for example "0" gives False and "255"
    ''' gives True. Text that fails number_check is never compared.
    ''' </summary>
    Private Function downupsecdeadinterval_checking(ByVal identifier_value As String) As Boolean
        downupsecdeadinterval_checking = False

        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 255 Then
                downupsecdeadinterval_checking = True
            Else
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Same pattern as above with a range of 1 to 32767.
    ''' </summary>
    Private Function interface_keepaliveinterval_checking(ByVal identifier_value As String) As Boolean
        interface_keepaliveinterval_checking = False

        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 32767 Then
                interface_keepaliveinterval_checking = True
            Else
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Removes one trailing "k", "m" or "g" before the numeric check. For "100m", InStrRev finds
    ''' "m" at position 4, which equals the length 4, so "100" is checked. Without a suffix InStrRev
    ''' gives 0, which differs from the length, and the text is checked whole. No range is applied.
    ''' </summary>
    Private Function interface_bandwidth_checking(ByVal identifier_value As String) As Boolean
        Dim strtempvalue As String
        interface_bandwidth_checking = False

        If (InStrRev(identifier_value, "k") = Len(identifier_value) Or InStrRev(identifier_value, "m") = Len(identifier_value) Or InStrRev(identifier_value, "g") = Len(identifier_value)) Then
            strtempvalue = Strings.Left(identifier_value, Len(identifier_value) - 1)
        Else
            strtempvalue = identifier_value
        End If

        If number_check(strtempvalue) = True Then
            interface_bandwidth_checking = True
        Else

        End If
    End Function

    
    ''' <summary>
    ''' Accepts any description of up to 50 characters, including an empty one.
    ''' </summary>
    Private Function condto_interfacedescription(ByVal identifier_value As String) As Boolean
        condto_interfacedescription = False

        If Len(identifier_value) <= 50 Then
            condto_interfacedescription = True
        End If
    End Function

    ''' <summary>
    ''' Resets the shared blnbutendis flag only when the close reason is UserClosing; other close
    ''' reasons leave it as it was.
    ''' </summary>
    Private Sub frminterfaceipconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub



    ''' <summary>
    ''' The order of the calls below matters. Control states set from dev_used_ind can be changed
    ''' again by the interface-name check. The speed list must exist before the file loader sets its
    ''' text. The database address and bandwidth load last, so they replace values taken from the
    ''' file.
    ''' </summary>
    Private Sub frminterfaceipconfiguration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

       
        ' A value of 2 disables the keepalive, encapsulation, clock rate and hold-time controls
        ' and shows link mode. A value of 1 hides link mode. Any other value leaves the designer
        ' defaults.
        If dev_used_ind = 2 Then
            txtkeepaliveinterval.Enabled = False
            txtkeepaliveupcount.Enabled = False
            txtkeepalivedowncount.Enabled = False
            cboencapsulation.Enabled = False
            cboclockrate.Enabled = False
            txtupholdtime.Enabled = False
            txtdownholdtime.Enabled = False

            lbllinkmode.Visible = True
            cbolinkmode.Visible = True
        ElseIf dev_used_ind = 1 Then
            lbllinkmode.Visible = False
            cbolinkmode.Visible = False
        End If
        ' Can undo what the block above set. With dev_used_ind = 2 and a name such as "se-0/0/0",
        ' the clock rate box is enabled again here.
        condtocheckfor_fxp0interface()
        fetch_interfacespeed()
        proctofetch_interfacedetails()
        proctofetch_address()
        proctofetch_bandwidth()

    End Sub

    ''' <summary>
    ''' Takes column index 7 of the first interface_holdtime_pmt row for this device and interface.
    ''' When there is no row, the value is DBNull or the value is empty, the bandwidth box keeps the
    ''' text it already has, which may have come from the file.
    ''' </summary>
    Private Sub proctofetch_bandwidth()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intdevnumber As Integer
        Dim strbandwidth As String = ""

        intdevnumber = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from interface_holdtime_pmt where dev_num=" & intdevnumber & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("@int_name", If(strinterfacetype, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            strbandwidth = IIf(IsDBNull(rdr(7)) = True, "", rdr(7))
        End If
        rdr.Close()

        If strbandwidth <> "" Then
            txtbandwidth.Text = strbandwidth
        End If
    End Sub

    ''' <summary>
    ''' Uses substring tests in a fixed order. A name containing "fxp0" disables the description,
    ''' bandwidth, keepalive, encapsulation, clock, status and hold-time controls. "me0" disables
    ''' the same set plus link mode and speed. Any other name containing "se" anywhere enables clock
    ''' rate, and all remaining names, for example "ge-0/0/0", disable it.
    ''' </summary>
    Private Sub condtocheckfor_fxp0interface()
        If InStr(strinterfacetype, "fxp0") > 0 Then
            txtdescription.Enabled = False
            txtbandwidth.Enabled = False
            txtkeepaliveinterval.Enabled = False
            txtkeepaliveupcount.Enabled = False
            txtkeepalivedowncount.Enabled = False
            cboencapsulation.Enabled = False
            cboclockrate.Enabled = False
            cbointstatus.Enabled = False
            cboencapsulation.Enabled = False
            txtupholdtime.Enabled = False
            txtdownholdtime.Enabled = False
        ElseIf InStr(strinterfacetype, "me0") > 0 Then
            txtdescription.Enabled = False
            txtbandwidth.Enabled = False
            txtkeepaliveinterval.Enabled = False
            txtkeepaliveupcount.Enabled = False
            txtkeepalivedowncount.Enabled = False
            cboencapsulation.Enabled = False
            cboclockrate.Enabled = False
            cbointstatus.Enabled = False
            cboencapsulation.Enabled = False
            txtupholdtime.Enabled = False
            txtdownholdtime.Enabled = False
            cbolinkmode.Enabled = False
            cbospeed.Enabled = False
        ElseIf InStr(strinterfacetype, "se") > 0 Then
            cboclockrate.Enabled = True
        Else
            cboclockrate.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Uses the text before the first "-" in upper case. "so-1/0/0" gives "SO" and the
    ''' OC3/OC12/OC48 choices. "fe", "ge", "se" or "fxp0" give 10m and 100m. A name without a
    ''' hyphen, such as "fxp0", splits to itself. Any other prefix leaves the list empty.
    ''' </summary>
    Private Sub fetch_interfacespeed()
        Dim strentry() As String
        Dim strinttype As String = ""
        cbospeed.Items.Clear()
        strentry = Split(strinterfacetype, "-")

        If UCase(strentry(0)) = "SO" Then
            cbospeed.Items.Add("OC3")
            cbospeed.Items.Add("OC12")
            cbospeed.Items.Add("OC48")
        ElseIf UCase(strentry(0)) = "FE" Or UCase(strentry(0)) = "GE" Or UCase(strentry(0)) = "SE" Or UCase(strentry(0)) = "FXP0" Then
            cbospeed.Items.Add("10m")
            cbospeed.Items.Add("100m")
        End If
    End Sub

    ''' <summary>
    ''' Reads the configuration file line by line. It looks for a line that is exactly "Begin " plus
    ''' the logged-in device name, then reads until a line that is exactly "End". Within that block,
    ''' the current interface is tracked from nested "Begin" lines, and each setting line found
    ''' while inside the selected interface is passed to its loader.
    ''' </summary>
    Private Sub proctofetch_interfacedetails()
        Dim filecounter As Integer
        Dim strnewline As String
        Dim strmakecomparison As String = ""
        Dim strtempinterfacename As String
        Dim strentry() As String

        ' FreeFile gives an unused file number, which FileClose releases once scanning ends.
        filecounter = FreeFile()

        ' The file path comes from App_path() with "\jconfig_pmt.jcf" appended.
        FileOpen(filecounter, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)

        ' After a device block ends, the outer loop keeps scanning, so any later block with the
        ' same device name is read as well.
        Do While (Not EOF(filecounter))
            strnewline = LineInput(filecounter)

            If (strnewline = "Begin " & system_device) Then    'to check for the selected device which is logged in
                Do While (Not EOF(filecounter))
                    strnewline = LineInput(filecounter)

                    ' This test runs before trimming, so only an unindented "End" ends the device
                    ' block. Indented "End" lines of nested blocks become one-word entries after
                    ' the split and are skipped.
                    If (strnewline = "End") Then
                        Exit Do
                    End If

                    strnewline = Trim(strnewline)
                    strentry = Split(strnewline, " ")

                    ' A "Begin" line naming the selected interface starts matching. Begin lines
                    ' for interface-options, unit, family, serial-options and ether-options keep
                    ' the current match, so settings in those sub-blocks still apply. Any other
                    ' "Begin" name stops matching until the selected interface appears again.
                    If UBound(strentry) > 0 Then    'This is be the interface name
                        If strentry(0) = "Begin" Then
                            If Trim(strentry(1)) = strinterfacetype Then
                                strmakecomparison = strinterfacetype
                            Else
                                If Trim(strentry(1)) <> "interface-options" And Trim(strentry(1)) <> "unit" And Trim(strentry(1)) <> "family" And Trim(strentry(1)) <> "serial-options" And Trim(strentry(1)) <> "ether-options" Then
                                    strmakecomparison = ""
                                End If
                            End If
                        End If
                    End If
                    
                    If strmakecomparison <> "" And strmakecomparison = strinterfacetype Then
                        strtempinterfacename = strmakecomparison

                    Else
                        strtempinterfacename = ""

                    End If

                    ' Keys are matched with InStr = 1, meaning at the start of the trimmed line,
                    ' and are tried in this order; a line goes to at most one loader.
                    If InStr(strnewline, "encapsulation") = 1 Then

                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_encapsulation(strnewline)
                        Else
                        End If
                    ElseIf InStr(strnewline, "interface_status") = 1 Then
                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_intstatus(strnewline)
                        Else
                        End If
                    ElseIf InStr(strnewline, "description") = 1 Then

                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_description(strnewline)
                        Else
                        End If

                    ElseIf InStr(strnewline, "clock-rate") = 1 Then
                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_clockrate(strnewline)
                        Else
                        End If
                    ElseIf InStr(strnewline, "speed") = 1 Then
                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_speed(strnewline)
                        Else
                        End If
                    ElseIf InStr(strnewline, "link-mode") = 1 Then
                        If strtempinterfacename <> "" And strtempinterfacename = strinterfacetype Then
                            proctofetch_linkmode(strnewline)
                        Else
                        End If
                    ElseIf InStr(strnewline, "address") = 1 Then
                        ' For fxp0 or me0, only address lines inside that interface's block are
                        ' applied.
                        If (strinterfacetype = "fxp0" Or strinterfacetype = "me0") And strtempinterfacename = strinterfacetype Then
                            proctofetch_address1(strnewline)
                        End If
                    End If
                Loop
            End If
        Loop
        FileClose(filecounter)
    End Sub

    ''' <summary>
    ''' Takes the text after the first "=" and trims it; "interface_status = disable" gives
    ''' "disable". Only the exact value "disable" selects Disable, and anything else, including
    ''' "unassigned", selects Enable.
    ''' </summary>
    Private Sub proctofetch_intstatus(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum = "disable" Then
            cbointstatus.Text = "Disable"
        Else
            cbointstatus.Text = "Enable"
        End If

    End Sub

    Private Sub proctofetch_address1(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        Dim strrealip() As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)

        If strprefixnum <> "unassigned" Then
            strentry = Split(strprefixnum, "/")
            txtprefix.Text = strentry(1)
            strrealip = Split(strentry(0), ".")
            txtipadd1.Text = strrealip(0)
            txtipadd2.Text = strrealip(1)
            txtipadd3.Text = strrealip(2)
            txtipadd4.Text = strrealip(3)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same value rule as the other loaders: the text after the first "=", trimmed, with
    ''' "unassigned" meaning no change. It runs after fetch_interfacespeed has filled the list.
    ''' </summary>
    Private Sub proctofetch_speed(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            cbospeed.Text = strprefixnum
        End If
    End Sub

    ''' <summary>
    ''' Same value rule; sets the link mode text.
    ''' </summary>
    Private Sub proctofetch_linkmode(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            cbolinkmode.Text = strprefixnum
        End If
    End Sub

    ''' <summary>
    ''' Same value rule; sets the clock rate text.
    ''' </summary>
    Private Sub proctofetch_clockrate(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            cboclockrate.Text = strprefixnum
        End If
    End Sub

    ''' <summary>
    ''' Same value rule, so a description is cut at any second "=" it contains.
    ''' </summary>
    Private Sub proctofetch_description(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            txtdescription.Text = strprefixnum
        End If
    End Sub

    ''' <summary>
    ''' Line-based overload with the same value rule as the loaders above. Load calls the overload
    ''' without parameters, which reads from the database.
    ''' </summary>
    Private Sub proctofetch_bandwidth(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            txtbandwidth.Text = strprefixnum
        End If
    End Sub

    ''' <summary>
    ''' Returns the second word of a "Begin ..." line. For any other line neither assignment runs,
    ''' and the undeclared Object result is Nothing.
    ''' </summary>
    Private Function checkfor_interfacenameinfile(ByVal strnewline As String)
        Dim strentry() As String
        strentry = Split(strnewline, " ")
        If UBound(strentry) > 0 Then
            If strentry(0) = "Begin" Then
                checkfor_interfacenameinfile = strentry(1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same value rule; sets the encapsulation text.
    ''' </summary>
    Private Sub proctofetch_encapsulation(ByVal strnewline As String)
        Dim strentry() As String
        Dim strprefixnum As String
        strentry = Split(strnewline, "=")
        strprefixnum = strentry(1)
        strprefixnum = Trim(strprefixnum)
        If strprefixnum <> "unassigned" Then

            cboencapsulation.Text = strprefixnum
        End If
    End Sub

    
    Private Sub proctofetch_address()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strtempaddress As String = ""
        Dim intdevnumber As Integer
        Dim stripadd() As String
        Dim strprefix As String = ""

        intdevnumber = function_toretdevicenumber(system_device)
        ' function to retrieve the device number to differentiate the devices logged in
        cmd = New OleDbCommand("select * from interface_details_pmt where dev_num=" & intdevnumber & " and interface_name=?", Connection)
        cmd.Parameters.AddWithValue("@interface_name", If(strinterfacetype, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            strtempaddress = rdr(1)
            strprefix = rdr(3)
        End If
        rdr.Close()
        If strtempaddress <> "UA" And strtempaddress <> "" And strtempaddress <> "NA" Then
            stripadd = Split(strtempaddress, ".")
            If UBound(stripadd) > 0 Then
                txtipadd1.Text = stripadd(0)
                txtipadd2.Text = stripadd(1)
                txtipadd3.Text = stripadd(2)
                txtipadd4.Text = stripadd(3)
                txtprefix.Text = strprefix
            End If
        End If
       
    End Sub

    ''' <summary>
    ''' Reads hold times from columns 1 and 2 of the first matching row, with DBNull read as 0. A
    ''' zero value leaves its box unchanged, so a real hold time of 0 is never shown.
    ''' </summary>
    Private Sub proctofetch_holdtime()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intupholdtime As Integer
        Dim intdownholdtime As Integer
        Dim intdevnumber As Integer

        intdevnumber = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from interface_holdtime_pmt where dev_num=" & intdevnumber & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("@int_name", If(strinterfacetype, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            intupholdtime = IIf(IsDBNull(rdr(1)) = True, 0, rdr(1))
            intdownholdtime = IIf(IsDBNull(rdr(2)) = True, 0, rdr(2))
        End If
        rdr.Close()
        If intupholdtime <> 0 Then
            txtupholdtime.Text = intupholdtime
        End If
        If intdownholdtime <> 0 Then
            txtdownholdtime.Text = intdownholdtime
        End If
               
    End Sub

    ''' <summary>
    ''' Reads the keepalive interval and the down and up counts from columns 4, 5 and 6, with DBNull
    ''' read as 0. All three boxes are filled only when the interval is non-zero, and in that case
    ''' the counts are shown even when they are 0.
    ''' </summary>
    Private Sub proctofetch_keepalives()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intkeepaliveinterval As Integer
        Dim intkeepalivedowncount As Integer
        Dim intkeepaliveupcount As Integer
        Dim intdevnumber As Integer

        intdevnumber = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from interface_holdtime_pmt where dev_num=" & intdevnumber & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("@int_name", If(strinterfacetype, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            intkeepaliveinterval = IIf(IsDBNull(rdr(4)) = True, 0, rdr(4))
            intkeepalivedowncount = IIf(IsDBNull(rdr(5)) = True, 0, rdr(5))
            intkeepaliveupcount = IIf(IsDBNull(rdr(6)) = True, 0, rdr(6))
        End If
        rdr.Close()
        If intkeepaliveinterval <> 0 Then
            txtkeepaliveinterval.Text = intkeepaliveinterval
            txtkeepalivedowncount.Text = intkeepalivedowncount
            txtkeepaliveupcount.Text = intkeepaliveupcount

        End If

    End Sub

    ''' <summary>
    ''' Looks up the dev_num for a device name in dev_names. When no row matches, the Integer result
    ''' keeps its default of 0, and that 0 is then joined into the callers' queries.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        cmd1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", Connection)
        cmd1.Parameters.AddWithValue("@dev_name", If(strtmpdevname, ""))
        rdr1 = cmd1.ExecuteReader
        If rdr1.HasRows Then
            rdr1.Read()
            function_toretdevicenumber = CInt(rdr1(0))

        End If
        rdr1.Close()

    End Function

    ''' <summary>
    ''' Marks every typed character as handled, so the combo value can be picked from the list but
    ''' not typed. The same pattern is used for the other combo boxes below.
    ''' </summary>
    Private Sub cbospeed_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbospeed.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboencapsulation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboencapsulation.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboclockrate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboclockrate.KeyPress
        e.Handled = True
    End Sub
    Private Sub txtprefix_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefix.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Checks the prefix only once it has two characters; a single digit such as "8" is never
    ''' checked here. For example "24" moves focus to encapsulation, while "32" shows a message and
    ''' clears the box.
    ''' </summary>
    Private Sub txtprefix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtprefix.TextChanged
        If Len(txtprefix.Text) >= 2 Then
            If Val(txtprefix.Text) >= 0 And Val(txtprefix.Text) <= 24 Then

                cboencapsulation.Focus()
            Else
                MsgBox("Invalid prefix length,please enter the value between 0-24")
                txtprefix.Text = ""
                txtprefix.Focus()
            End If
        Else
        End If
    End Sub

    Private Sub cbointstatus_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointstatus.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same octet check; a valid last octet moves focus to the prefix box.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtprefix.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        Else
        End If
    End Sub

    Private Sub cbolinkmode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbolinkmode.KeyPress
        e.Handled = True
    End Sub
End Class
