''' <summary>
''' A dialog that collects one network address, builds router configuration commands for RIP, EIGRP,
''' OSPF or BGP from it, and scores the entry against stored correct answers. For OSPF it also
''' collects a wildcard mask and an area. The constructor stores the protocol and number, and Load
''' shows the controls only OSPF needs. OK validates the fields and issues each command by setting
''' the shared prompt and query_rec and then calling multicmdlevelcheck2. It then builds an answer
''' key that checkfor_userans, checkfor_corans and update_labanswerstable match and record in the
''' database. The octet boxes accept only digits, move on by themselves after three characters, and
''' respond to the arrow keys.
''' </summary>
Public Class frmaddnetwork

    ''' <summary>
    ''' Protocol name given by the caller. butok_Click compares it with "RIP", "EIGRP", "OSPF" and
    ''' "BGP" exactly; any other value skips the OSPF checks and every command branch, so OK just
    ''' closes the form.
    ''' </summary>
    Dim strprotsel As String
    ''' <summary>
    ''' For RIP only the value 2 matters, because it adds "version 2". For EIGRP, OSPF and BGP it is
    ''' the number placed after "router &lt;protocol&gt;" and inside the answer key.
    ''' </summary>
    Dim intversno As Integer

    ''' <summary>
    ''' Both values are stored before Load runs, and Load reads strprotsel to decide which controls
    ''' to show.
    ''' </summary>
    Public Sub New(ByVal strprot As String, ByVal intversionnum As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strprotsel = strprot
        intversno = intversionnum

    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Validation runs in screen order and stops at the first bad field, giving it focus. Commands
    ''' are only issued once every required field passes.
    ''' </summary>
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Dim ipaddress As String = ""
        Dim wildcardmask As String = ""

        ' Each octet is only checked for being non-empty here. KeyPress already limits the boxes
        ' to digits, and the 0-255 range is checked only when three characters are typed.
        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid network address,please check", , "CYDEVEX")
            Exit Sub
        End If

        If txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid network address,please check", , "CYDEVEX")
            Exit Sub
        End If

        If txtipadd3.Text = "" Then
            txtipadd3.Focus()
            MsgBox("invalid network address,please check", , "CYDEVEX")
            Exit Sub
        End If

        If txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid network address,please check", , "CYDEVEX")
            Exit Sub
        Else
            ipaddress = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
        End If

        ' Only OSPF needs a wildcard mask and an area, so the other protocols skip these checks
        ' and wildcardmask stays "".
        If strprotsel = "OSPF" Then
            If WildcardOctet1Box.Text = "" Then
                WildcardOctet1Box.Focus()
                MsgBox("invalid wildcard mask,please check", , "CYDEVEX")
                Exit Sub
            End If

            If WildcardOctet2Box.Text = "" Then
                WildcardOctet2Box.Focus()
                MsgBox("invalid wildcard masks,please check", , "CYDEVEX")
                Exit Sub
            End If

            If WildcardOctet3Box.Text = "" Then
                WildcardOctet3Box.Focus()
                MsgBox("invalid wildcard mask,please check", , "CYDEVEX")
                Exit Sub

            End If
            If WildcardOctet4Box.Text = "" Then
                WildcardOctet4Box.Focus()
                MsgBox("invalid wildcard mask,please check", , "CYDEVEX")
                Exit Sub
            Else
                wildcardmask = WildcardOctet1Box.Text & "." & WildcardOctet2Box.Text & "." & WildcardOctet3Box.Text & "." & WildcardOctet4Box.Text

            End If

            If txtospfarea.Text = "" Then
                MsgBox("Enter the OSPF area", , "CYDEVEX")
                txtospfarea.Focus()
                Exit Sub
            End If

            ' IsNumeric only checks the text as a whole. The area is placed into the command and
            ' key exactly as typed; failing text is cleared so the user retypes it.
            If Not IsNumeric(txtospfarea.Text) Then
                MsgBox("Enter valid ospf area id", , "CYDEVEX")
                txtospfarea.Text = ""
                txtospfarea.Focus()
                Exit Sub
            End If

        End If
        ' tstr is the answer key. checkfor_userans compares it for equality with the stored
        ' answer, so its format, with fields joined by "#", must match the stored rows.
        Dim tstr As String
        ' Each command is issued by assigning prompt and query_rec and then calling
        ' multicmdlevelcheck2 with no arguments, so the pair must be set before every call.
        If strprotsel = "RIP" Then
            prompt = "(config)#"
            query_rec = "router rip"
            multicmdlevelcheck2()

            If intversno = 2 Then
                prompt = "(config-router)#"
                query_rec = "version 2"
                multicmdlevelcheck2()

            End If
            prompt = "(config-router)#"
            query_rec = "network " & ipaddress
            multicmdlevelcheck2()
            tstr = "rip#" & ipaddress
            checkfor_userans(tstr)

        ElseIf strprotsel = "EIGRP" Then
            prompt = "(config)#"
            query_rec = "router eigrp " & intversno
            versno = intversno
            multicmdlevelcheck2()

            prompt = "(config-router)#"
            query_rec = "network " & ipaddress
            multicmdlevelcheck2()
            tstr = "eigrp#" & intversno & "#" & ipaddress
            checkfor_userans(tstr)

        ElseIf strprotsel = "OSPF" Then
            prompt = "(config)#"
            query_rec = "router ospf " & intversno
            versno = intversno
            multicmdlevelcheck2()

            prompt = "(config-router)#"
            query_rec = "network " & ipaddress & " " & wildcardmask & " area " & txtospfarea.Text
            multicmdlevelcheck2()
            tstr = "ospf#" & intversno & "#" & ipaddress & "#" & wildcardmask & "#" & txtospfarea.Text
            checkfor_userans(tstr)

        ElseIf strprotsel = "BGP" Then
            prompt = "(config)#"
            query_rec = "router bgp " & intversno
            versno = intversno
            multicmdlevelcheck2()

            prompt = "(config-router)#"
            query_rec = "network " & ipaddress
            multicmdlevelcheck2()
            tstr = "bgp#" & intversno & "#" & ipaddress
            checkfor_userans(tstr)
        End If
        ' The form closes after any branch, whether or not the entry matched a stored answer.
        Me.Close()


    End Sub

    ''' <summary>
    ''' Clears gblnlabsuccess first, so after this call it is True only if update_labanswerstable
    ''' recorded a first completion during this call.
    ''' </summary>
    Private Sub checkfor_userans(ByVal strcmdtyped As String)

        gblnlabsuccess = False
        Dim cmdsel As OleDb.OleDbCommand
        ' OleDb parameters are positional, so the order of the AddWithValue calls must match the
        ' order of the "?" placeholders.
        cmdsel = New OleDb.OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        cmdsel.Parameters.AddWithValue("@labind", gintlabind)
        cmdsel.Parameters.AddWithValue("@devname", deviceused)
        Dim ansreader As OleDb.OleDbDataReader = cmdsel.ExecuteReader
        Do While ansreader.Read()
            Dim cmdupt As OleDb.OleDbCommand
            ' ansreader(1) and ansreader(3) are read by position from "select *", so this depends
            ' on the column order of LabDemoGUI_CorAnswers: devname at index 1 and the expected answer
            ' at index 3.
            Dim devname As String = ansreader(1)
            Dim actualans As String = ansreader(3)
            If devname = deviceused Then

                ' Each row whose stored answer equals the typed key is marked with its own
                ' parameterised update, and the completion check runs after every such match.
                If strcmdtyped = actualans Then
                    cmdupt = New OleDb.OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", Connection)
                    cmdupt.Parameters.AddWithValue("@labind", gintlabind)
                    cmdupt.Parameters.AddWithValue("@devname", deviceused)
                    cmdupt.Parameters.AddWithValue("@corans", actualans)
                    cmdupt.ExecuteNonQuery()
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If

            End If

        Loop
        ansreader.Close()
    End Sub

    ''' <summary>
    ''' True when every LabDemoGUI_CorAnswers row for this lab and device has userans set. It is only
    ''' reached after a row was matched, so the count is at least 1 and the 0 = 0 case does not
    ''' arise from here.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        'check for completion of corrrect answers
        Dim cmdsel As OleDb.OleDbCommand
        ' First count: every answer row for this lab and device.
        cmdsel = New OleDb.OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        cmdsel.Parameters.AddWithValue("@labind", gintlabind)
        cmdsel.Parameters.AddWithValue("@devname", deviceused)
        Dim ansreader As OleDb.OleDbDataReader = cmdsel.ExecuteReader
        ansreader.Read()
        Dim intnoofrows As Integer = ansreader(0)
        ansreader.Close()

        ' Second count: only the rows already marked as answered. Example: 3 rows with 3 marked
        ' gives True; with 2 marked it gives False.
        cmdsel = New OleDb.OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", Connection)
        cmdsel.Parameters.AddWithValue("@labind", gintlabind)
        cmdsel.Parameters.AddWithValue("@devname", deviceused)
        ansreader = cmdsel.ExecuteReader
        ansreader.Read()
        Dim userscorrectchoices As Integer = ansreader(0)
        ansreader.Close()

        If intnoofrows = userscorrectchoices Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Sets gblnlabsuccess True only when labsuccess is not yet set. A lab that was already
    ''' completed leaves the flag False, as checkfor_userans reset it.
    ''' </summary>
    Private Sub update_labanswerstable()

        Dim cmdsel As OleDb.OleDbCommand
        cmdsel = New OleDb.OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", Connection)
        cmdsel.Parameters.AddWithValue("@labind", gintlabind)
        cmdsel.Parameters.AddWithValue("@devname", deviceused)
        Dim ansreader As OleDb.OleDbDataReader = cmdsel.ExecuteReader

        ' With no Lab_DemoGUIAnswers row this stays False. The flag is then set, and the update
        ' matches no rows.
        Dim labsuccesstatus As Boolean
        If ansreader.HasRows Then
            ansreader.Read()
            labsuccesstatus = ansreader(0)
        End If
        ansreader.Close()
        ' Example: stored labsuccess True means nothing changes; stored False sets the flag and
        ' writes yes.
        If labsuccesstatus = False Then
            gblnlabsuccess = True
            Dim cmdupt As OleDb.OleDbCommand
            cmdupt = New OleDb.OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", Connection)
            cmdupt.Parameters.AddWithValue("@labind", gintlabind)
            cmdupt.Parameters.AddWithValue("@devname", deviceused)
            cmdupt.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Only UserClosing clears gblnaddnetclose; closes for any other reason leave it unchanged.
    ''' </summary>
    Private Sub frmaddnetwork_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason

            Case CloseReason.UserClosing
                'Handle event
                gblnaddnetclose = False
        End Select

    End Sub

    ''' <summary>
    ''' The OSPF-only controls are hidden first and then shown again only for OSPF, so every other
    ''' protocol sees just the address boxes.
    ''' </summary>
    Private Sub frmaddnetwork_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtipadd1.Focus()
        lblospfarea.Visible = False
        lblwildcardmask.Visible = False
        txtospfarea.Visible = False
        grpwildcardmask.Visible = False

        If strprotsel = "OSPF" Then
            lblospfarea.Visible = True
            lblwildcardmask.Visible = True
            txtospfarea.Visible = True
            grpwildcardmask.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys move between the four address boxes. The first box has only Right and the
    ''' last only Left, because there is nothing beyond them.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digits and control characters such as Backspace pass; every other key is swallowed before it
    ''' reaches the box.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If

    End Sub

    ''' <summary>
    ''' A value is range-checked only once it reaches three characters; one or two digits can be at
    ''' most 99. Example: "255" moves focus on, "300" shows the message and clears the box. Clearing
    ''' raises TextChanged again with length 0, which does nothing.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(sender As Object, e As EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then

            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
            End If
        Else

        End If

    End Sub

    Private Sub txtipadd2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtipadd2.KeyDown

        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()

        End If

    End Sub

    Private Sub txtipadd2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    Private Sub txtipadd2_TextChanged(sender As Object, e As EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then

            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
            End If
        Else

        End If
    End Sub

    Private Sub txtipadd3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()

        End If

    End Sub

    Private Sub txtipadd3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    Private Sub txtipadd3_TextChanged(sender As Object, e As EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then

            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd3.Text = ""
                txtipadd3.Focus()
            End If
        Else

        End If
    End Sub

    Private Sub txtipadd4_KeyDown(sender As Object, e As KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtipadd3.Focus()

        End If
    End Sub

    Private Sub txtipadd4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    ''' <summary>
    ''' The last address octet passes focus on to the first wildcard box.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(sender As Object, e As EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then

            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                WildcardOctet1Box.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' The wildcard boxes repeat the address boxes' rules: arrow-key movement, digits only, and a
    ''' 0-255 check with auto-advance at three characters.
    ''' </summary>
    Private Sub txtwmask1_KeyDown(sender As Object, e As KeyEventArgs) Handles WildcardOctet1Box.KeyDown
        If e.KeyCode = Keys.Right Then
            WildcardOctet2Box.Focus()

        End If
    End Sub

    Private Sub txtwmask1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles WildcardOctet1Box.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    Private Sub txtwmask1_TextChanged(sender As Object, e As EventArgs) Handles WildcardOctet1Box.TextChanged
        If Len(WildcardOctet1Box.Text) >= 3 Then

            If Val(WildcardOctet1Box.Text) >= 0 And Val(WildcardOctet1Box.Text) <= 255 Then
                WildcardOctet2Box.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                WildcardOctet1Box.Text = ""
                WildcardOctet1Box.Focus()
            End If
        Else

        End If

    End Sub

    Private Sub txtwmask2_KeyDown(sender As Object, e As KeyEventArgs) Handles WildcardOctet2Box.KeyDown

        If e.KeyCode = Keys.Right Then
            WildcardOctet3Box.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            WildcardOctet1Box.Focus()
        End If
    End Sub

    Private Sub txtwmask2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles WildcardOctet2Box.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    Private Sub txtwmask2_TextChanged(sender As Object, e As EventArgs) Handles WildcardOctet2Box.TextChanged
        If Len(WildcardOctet2Box.Text) >= 3 Then

            If Val(WildcardOctet2Box.Text) >= 0 And Val(WildcardOctet2Box.Text) <= 255 Then
                WildcardOctet3Box.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                WildcardOctet2Box.Text = ""
                WildcardOctet2Box.Focus()
            End If
        Else

        End If
    End Sub

    Private Sub txtwmask3_KeyDown(sender As Object, e As KeyEventArgs) Handles WildcardOctet3Box.KeyDown
        If e.KeyCode = Keys.Right Then
            WildcardOctet4Box.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            WildcardOctet2Box.Focus()

        End If
    End Sub

    Private Sub txtwmask3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles WildcardOctet3Box.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    Private Sub txtwmask3_TextChanged(sender As Object, e As EventArgs) Handles WildcardOctet3Box.TextChanged
        If Len(WildcardOctet3Box.Text) >= 3 Then

            If Val(WildcardOctet3Box.Text) >= 0 And Val(WildcardOctet3Box.Text) <= 255 Then
                WildcardOctet4Box.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                WildcardOctet3Box.Text = ""
                WildcardOctet3Box.Focus()
            End If
        Else

        End If
    End Sub

    Private Sub txtwmask4_KeyDown(sender As Object, e As KeyEventArgs) Handles WildcardOctet4Box.KeyDown
        If e.KeyCode = Keys.Left Then
            WildcardOctet3Box.Focus()

        End If
    End Sub

    Private Sub txtwmask4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles WildcardOctet4Box.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            'No match so set Handled to True
            'Which stops this key being entered in to the control
        Else

        End If
    End Sub

    ''' <summary>
    ''' A valid last wildcard octet moves focus to the OSPF area box. An out-of-range value is
    ''' cleared and keeps focus, as in the other boxes.
    ''' </summary>
    Private Sub txtwmask4_TextChanged(sender As Object, e As EventArgs) Handles WildcardOctet4Box.TextChanged
        If Len(WildcardOctet4Box.Text) >= 3 Then

            If Val(WildcardOctet4Box.Text) >= 0 And Val(WildcardOctet4Box.Text) <= 255 Then
                txtospfarea.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                WildcardOctet4Box.Text = ""
                WildcardOctet4Box.Focus()
            End If
        Else

        End If
    End Sub

End Class
