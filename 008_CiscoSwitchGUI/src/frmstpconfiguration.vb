' Lets the user set spanning-tree options for the current device and, when dev_used_ind is 2 and
' the root-switch box is checked, sends a VLAN 1 root command through multicmdlevelcheck2 and
' grades it against the lab's stored answers. On load the port combo box is filled with interface
' names from swiptbl for the device found in swdevtbl. Grading runs checkfor_userans, then
' checkfor_corans, then update_labanswerstable, all on the shared connection con and keyed by
' gintlabind and deviceused. Keypress handlers keep the numeric boxes to digits.
Imports System.Data.OleDb

Public Class frmstpconfiguration

    'Closing the form sets the running flag to false
    Private Sub frmstpconfiguration_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Only a user-initiated close clears blnisfrunning; other close reasons, such as
                ' Windows shutdown, leave the flag as it was.
                blnisfrunning = False
        End Select
    End Sub

    'Apply stp configuration
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click

        ' For any other dev_used_ind value nothing is applied and the form simply closes.
        If dev_used_ind = 2 Then
            If chkrootswitch.Checked = True Then
                ' The globals prompt and query_rec are set first because they are what
                ' multicmdlevelcheck2 is run with.
                prompt = "(config)#"
                query_rec = "spanning-tree vlan 1 root"
                multicmdlevelcheck2()
                ' This key is compared case-insensitively with the corans column, so "VLAN1#ROOT"
                ' would also count as correct.
                Dim cmndenterd As String = "vlan1#root"
                'Check For User answer
                checkfor_userans(cmndenterd)
            End If

            ' One non-empty field is enough to show the message, and none of these values is sent
            ' to the device.
            If txtportpriority.Text <> "" Or txtforwardtime.Text <> "" Or txtmaxage.Text <> "" Or txtswitchpriority.Text <> "" Or txthellotime.Text <> "" Then
                MsgBox("This feature is not available in demo version", MsgBoxStyle.OkOnly, "STP Configuration")
            End If
        End If
        ' Reached on every path, so OK always closes the form.
        Me.Close()
    End Sub

    'port priority Check
    Private Sub txtportpriority_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtportpriority.KeyPress
        'Only Digits Accepted
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            ' Setting Handled drops the key; control characters such as Backspace pass so the text
            ' can still be edited.
            e.Handled = True
        Else

        End If
    End Sub

    'Switch Priority Check
    Private Sub txtswitchpriority_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtswitchpriority.KeyPress

        'Only Digits Accepted
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub

    'Condition for every switch-priority
    Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
        ' Accepts 0 or a multiple of 4096 up to 61440: "8192" is 4096*2 and passes, while "5000"
        ' is in range but matches no multiple and returns False.
        condfor_switchpriority = False
        Dim tmpval As Object = 4096
        Dim tmpnum As Object
        'First Condition, Switch Priority From 0 to 61440
        If (cmndvalue >= 0 And cmndvalue <= 61440) Then
            'If 0 entered then any thing else
            If (cmndvalue = 0 Or cmndvalue = 4096) Then
                condfor_switchpriority = True
                'If greater than 4096
            ElseIf cmndvalue > 4096 Then
                'Check for other conditions
                For tmpcnt As Integer = 2 To 15
                    ' tmpcnt from 2 to 15 yields 8192 through 61440, the top of the allowed range.
                    tmpnum = tmpval * tmpcnt
                    ' The product becomes a string, so the check compares it with the entered
                    ' text, for example "8192" against "8192".
                    tmpnum = CStr(tmpnum)
                    'If matches any number then good or bad
                    If cmndvalue = tmpnum Then
                        condfor_switchpriority = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    'Condition for port priority check
    Private Function condfor_portpriority(ByVal cmndvalue As String) As Boolean
        condfor_portpriority = False
        ' Inclusive range, so 255 passes and 256 returns False.
        If (cmndvalue >= 0 And cmndvalue <= 255) Then
            condfor_portpriority = True
        End If
    End Function

    'Hello time check
    Private Sub txthellotime_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txthellotime.KeyPress
        'Only Digits Accepted
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub
    'Forwardtime check
    Private Sub txtforwardtime_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtforwardtime.KeyPress
        'Only Digits Accepted
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If

    End Sub
    'Max Age check
    Private Sub txtmaxage_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtmaxage.KeyPress
        'Only Digits Accepted
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If

    End Sub

    'Cancel form
    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub


    Private Sub frmstpconfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The port list is filled before the form is shown.
        fill_interface_details()

    End Sub

    'Fill Interface Details
    Private Sub fill_interface_details()
        ' The index is the first column of the device's row in swdevtbl and links to the ref
        ' column of swiptbl.
        Dim tmpdevindex As Integer = functoret_devindex()
        cbointport.Items.Clear()
        Dim tmpcmd As OleDbCommand = New OleDbCommand("select int_name from " & swiptbl & " where ref=" & tmpdevindex, con)
        Dim tmpreader2 As OleDbDataReader = tmpcmd.ExecuteReader
        While tmpreader2.Read
            cbointport.Items.Add(tmpreader2(0))
        End While
        tmpreader2.Close()

    End Sub

    'Return Device 
    Private Function functoret_devindex() As Integer
        ' The device name goes in as a parameter; only the first matching row is read.
        Dim tmpcmdtxt As String = "SELECT * from " & swdevtbl & " where dev_name = ? "
        Dim tmpcmd As OleDbCommand = New OleDbCommand(tmpcmdtxt, con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        Dim tmpreader As OleDbDataReader = tmpcmd.ExecuteReader
        If tmpreader.HasRows = True Then
            tmpreader.Read()
            ' With no matching row the function returns 0, so the interface query then looks for
            ' ref=0.
            functoret_devindex = tmpreader(0)
        End If
        tmpreader.Close()
    End Function

    'Check For User Answer
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        ' Reset first so gblnlabsuccess is True only when this call completes the lab for the
        ' first time.
        gblnlabsuccess = False
        Dim tmpcmdtxt As String = "select * from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?"
        Dim tmpcmd As OleDbCommand = New OleDbCommand(tmpcmdtxt, con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        Dim tmpreader As OleDbDataReader = tmpcmd.ExecuteReader
        'If the user enter the correct answer
        Dim tmpdevname As String
        Dim tmplabind As String
        Dim tmpcorans As String
        Dim tmpuserans As String
        While tmpreader.Read
            ' Columns are read by position: 1 holds the device name, 3 the correct answer.
            tmpdevname = tmpreader(1)
            tmplabind = tmpreader(2)
            tmpcorans = tmpreader(3)
            tmpuserans = tmpreader(5)
            ' The query already filters on devname, so this only rechecks the same condition.
            If tmpdevname = deviceused Then
                'If user ans
                If UCase(tmpuservalue) = UCase(tmpcorans) Then
                    'Update User ans to yes
                    Dim tmpupdatecmd As OleDbCommand = New OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    tmpupdatecmd.Parameters.AddWithValue("?", deviceused)
                    tmpupdatecmd.Parameters.AddWithValue("?", tmpcorans)
                    ' The row is marked answered before checkfor_corans runs, so the count
                    ' includes this answer.
                    tmpupdatecmd.ExecuteNonQuery()
                    ' Runs for each row whose answer matches, so the lab is re-checked once per
                    ' matching row.
                    If (checkfor_corans()) Then
                        update_labanswerstable()
                    End If

                End If
            End If
        End While
        tmpreader.Close()

    End Sub

    'Check for the correct Answers
    Private Function checkfor_corans() As Boolean
        'Get Cor ans count for this labname,
        'Then check if user ans has same count with correct answers
        'If yes then success
        'If no then not success
        Dim tmpcmd As OleDbCommand = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        Dim tmpreader As OleDbDataReader = tmpcmd.ExecuteReader
        tmpreader.Read()
        ' Total expected answers for this lab and device.
        Dim tmpdefcorans As Integer = tmpreader(0)
        tmpreader.Close()


        tmpcmd = New OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmpreader = tmpcmd.ExecuteReader
        tmpreader.Read()
        ' How many of those are already marked answered.
        Dim tmpcorans As Integer = tmpreader(0)
        tmpreader.Close()

        ' Equal counts mean every answer is in, for example 3 expected and 3 marked; a device with
        ' no rows gives 0 and 0 and also returns True.
        If tmpdefcorans = tmpcorans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function

    'Update Dashboard Table
    Private Sub update_labanswerstable()
        Dim tmplabsuccess As Boolean
        ' Reads the device's current success flag; with no row tmplabsuccess stays False.
        Dim tmpcmd As OleDbCommand = New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=" & gintlabind & " and devname=?", con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        Dim tmpreader As OleDbDataReader = tmpcmd.ExecuteReader
        If tmpreader.HasRows Then
            tmpreader.Read()
            tmplabsuccess = tmpreader(0)
        End If
        tmpreader.Close()

        ' Only a lab not yet marked successful raises gblnlabsuccess and is updated; a repeat
        ' completion leaves the global False.
        If tmplabsuccess = False Then
            gblnlabsuccess = True
            ' If no Lab_DemoGUIAnswers row exists for this device, the update changes nothing.
            tmpcmd = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            tmpcmd.Parameters.AddWithValue("?", deviceused)
            tmpcmd.ExecuteNonQuery()
        End If
    End Sub

End Class
