' Validates spanning-tree timer and priority values typed into the form and, for each non-empty
' valid field, sets the shared prompt and cmd_banner, passes a "set" command to
' condfor_commandtyped, calls procto_commit, and builds a tagged answer string.
' checkfor_useranswers compares that string with the LabGUI_CorAnswers rows for the current lab
' (gintlabind) and device (system_device) and marks matching rows. Once every row for that device
' is marked, update_labanswerstable records lab success in Lab_GUIAnswers. All queries share the
' connection con. On load, the interface combo box is filled from interface_details_temp for the
' current device.
Imports System.Data.OleDb 'for accessing microsoft access
Public Class StpConfigurationForm


    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        ' Cleared once per submit, so a field that completes the lab keeps it raised for the rest.
        gblnlabsuccess = False
        ' Fields are processed only when dev_used_ind is 2. Otherwise a message is shown and the
        ' form still closes at the end of the handler.
        If dev_used_ind = 2 Then
            ' Fields run in a fixed order: forward-delay, hello-time, max-age, bridge priority,
            ' port priority. Empty fields are skipped. An invalid field exits without closing the
            ' form, but fields before it have already been committed and scored.
            If txtforwarddelay.Text <> "" Then

                If forwarddelay_checking(txtforwarddelay.Text) = False Then
                    MsgBox("Invalid forward-delay (value must be between 4-30)")
                    txtforwarddelay.Text = ""
                    txtforwarddelay.Focus()
                    Exit Sub
                Else
                    ' prompt and cmd_banner are global state assigned before each command is
                    ' handed to condfor_commandtyped, so every field sets them again.
                    prompt = "#"
                    cmd_banner = "[edit protocols]"
                    Dim strtmpcommand As String
                    strtmpcommand = "set stp forward-delay " & txtforwarddelay.Text
                    condfor_commandtyped(strtmpcommand)
                    procto_commit()
                    Dim tmpuservalue As String
                    ' The answer tag joins a field prefix and the value, e.g. "fd#15". That is the
                    ' string matched against the stored correct answers.
                    tmpuservalue = "fd#" & txtforwarddelay.Text
                    checkfor_useranswers(tmpuservalue)
                End If
            End If

            If txthellotime.Text <> "" Then
                If hellotime_checking(txthellotime.Text) = False Then
                    MsgBox("Invalid Hello-Time (value must be between 1-10)")
                    txthellotime.Text = ""
                    txthellotime.Focus()
                    Exit Sub
                Else
                    prompt = "#"
                    cmd_banner = "[edit protocols]"
                    Dim strtmpcommand As String
                    strtmpcommand = "set stp hello-time " & txthellotime.Text
                    condfor_commandtyped(strtmpcommand)
                    procto_commit()
                    Dim tmpuservalue As String
                    tmpuservalue = "ht" & "#" & txthellotime.Text
                    checkfor_useranswers(tmpuservalue)
                End If
            End If


            If txtmaxage.Text <> "" Then
                If maxage_checking(txtmaxage.Text) = False Then
                    MsgBox("Invalid Max-Age (value must be between 6 - 40)")
                    txtmaxage.Text = ""
                    txtmaxage.Focus()
                    Exit Sub
                Else
                    prompt = "#"
                    cmd_banner = "[edit protocols]"
                    Dim strtmpcommand As String
                    strtmpcommand = "set stp max-age " & txtmaxage.Text
                    condfor_commandtyped(strtmpcommand)
                    procto_commit()
                    Dim tmpuservalue As String
                    tmpuservalue = "ma" & "#" & txtmaxage.Text
                    checkfor_useranswers(tmpuservalue)
                End If
            End If

            If txtbridgepriority.Text <> "" Then
                If bridgepriority_checking(txtbridgepriority.Text) = False Then
                    ' Valid bridge priorities are 0 or a multiple of 4096 up to 61440, e.g. 32768
                    ' = 4096 × 8.
                    MsgBox("Invalid Bridge priority (value must be between 0 to 61440 multiples of 4096 default is 32768)")
                    txtbridgepriority.Text = ""
                    txtbridgepriority.Focus()
                    Exit Sub
                Else
                    prompt = "#"
                    cmd_banner = "[edit protocols]"
                    Dim strtmpcommand As String
                    strtmpcommand = "set stp bridge-priority " & txtbridgepriority.Text
                    condfor_commandtyped(strtmpcommand)
                    procto_commit()
                    Dim tmpuservalue As String
                    tmpuservalue = "bp" & "#" & txtbridgepriority.Text
                    checkfor_useranswers(tmpuservalue)
                End If
            End If


            If txtportpriority.Text <> "" Then
                If stpinterface_priority_checking(txtportpriority.Text) = False Then
                    MsgBox("Invalid Port Priority (value must be between 0-240 increments of 16 default is 128)")
                    txtportpriority.Text = ""
                    txtportpriority.Focus()
                    Exit Sub
                Else
                    ' Port priority needs an interface. Its banner and answer tag use the
                    ' interface name instead of a fixed prefix, giving "<interface>#128".
                    If cboselinterface.Text <> "" Then
                        prompt = "#"
                        cmd_banner = "[edit protocols stp interface " & cboselinterface.Text & "]"
                        Dim strtmpcommand As String
                        strtmpcommand = "set priority " & txtportpriority.Text
                        condfor_commandtyped(strtmpcommand)
                        procto_commit()
                        Dim tmpuservalue As String
                        tmpuservalue = cboselinterface.Text & "#" & txtportpriority.Text
                        checkfor_useranswers(tmpuservalue)
                    Else
                        ' Leaves the form open so an interface can be chosen. Fields processed
                        ' earlier in this click have already been committed.
                        MsgBox("Select the interface to which configure the port priority")
                        cboselinterface.Focus()
                        Exit Sub
                    End If
                End If
            End If
        Else
            MsgBox("Select proper device for STP configuration")
        End If
        ' Reached after all fields succeed or after the wrong-device message.
        Me.Close()
    End Sub


    Private Sub checkfor_useranswers(ByVal tmpuservalue As String)
        ' Only update_labanswerstable raises gblnlabsuccess, and only when the lab completes for the
        ' first time.
        Dim cmd_answers As New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd_answers.Parameters.AddWithValue("devname", If(system_device, ""))
        Dim dbread_corans As OleDb.OleDbDataReader = cmd_answers.ExecuteReader
        While dbread_corans.Read
            Dim strtmpdevicename As String = dbread_corans.Item(1)
            Dim strtmpsec As String = dbread_corans.Item(2)
            Dim strtmpcorans As String = dbread_corans.Item(3)
            Dim strtmpquesind As String = dbread_corans.Item(5)
            Dim cmd_update As OleDb.OleDbCommand
            If strtmpdevicename = system_device Then
                ' The comparison ignores case, so "FD#15" matches a stored "fd#15".
                If UCase(tmpuservalue) = UCase(strtmpcorans) Then
                    ' The update matches on lab, device and answer text, so duplicate answer rows
                    ' are all marked together.
                    cmd_update = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd_update.Parameters.AddWithValue("devname", If(system_device, ""))
                    cmd_update.Parameters.AddWithValue("corans", If(strtmpcorans, ""))
                    cmd_update.ExecuteNonQuery()
                    Dim blnchkuser As Boolean
                    ' Completion is rechecked after each match, so it is detected on the very
                    ' answer that marks the last row.
                    blnchkuser = checkfor_corans()
                    If blnchkuser = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        dbread_corans.Close()
    End Sub


    ''' <summary>
    ''' Returns True when the number of rows for the lab and device equals the number with userans
    ''' set. For example, 5 rows with 5 marked gives True, and 5 with 4 gives False. It is only
    ''' called after a row was marked, so the count is never zero here.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim nooftotalques As Integer
        Dim noofuserans As Integer
        Dim cmd_answers As New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd_answers.Parameters.AddWithValue("devname", If(system_device, ""))
        Dim dbread_corans As OleDb.OleDbDataReader = cmd_answers.ExecuteReader
        dbread_corans.Read()
        nooftotalques = dbread_corans.Item(0)
        dbread_corans.Close()
        cmd_answers = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd_answers.Parameters.AddWithValue("devname", If(system_device, ""))
        dbread_corans = cmd_answers.ExecuteReader
        dbread_corans.Read()
        noofuserans = dbread_corans.Item(0)
        dbread_corans.Close()
        If nooftotalques = noofuserans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function


    ''' <summary>
    ''' With no Lab_GUIAnswers row for the lab and device, blnchklabsucess stays False.
    ''' gblnlabsuccess is then raised, and the update changes no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd_checklabsucess As OleDb.OleDbCommand
        Dim dbread_checklabsucess As OleDb.OleDbDataReader
        Dim blnchklabsucess As Boolean
        cmd_checklabsucess = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd_checklabsucess.Parameters.AddWithValue("devname", If(system_device, ""))
        dbread_checklabsucess = cmd_checklabsucess.ExecuteReader
        If dbread_checklabsucess.HasRows = True Then
            dbread_checklabsucess.Read()
            blnchklabsucess = dbread_checklabsucess.Item(0)
        End If
        dbread_checklabsucess.Close()
        ' An already-recorded success leaves gblnlabsuccess unchanged, so a repeated completion is
        ' not flagged again.
        If blnchklabsucess = False Then
            gblnlabsuccess = True
            cmd_checklabsucess = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd_checklabsucess.Parameters.AddWithValue("devname", If(system_device, ""))
            cmd_checklabsucess.ExecuteNonQuery()
        End If
    End Sub


    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 to 240, and only when number_check passes. For
    ''' example, 128 = 16 × 8 is accepted, while 100 and 256 are rejected because the loop stops at
    ''' 16 × 15.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier_value As String) As Boolean
        stpinterface_priority_checking = False
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) = 0 Then
                stpinterface_priority_checking = True
            ElseIf CDbl(identifier_value) > 0 Then
                Dim tmpintervalue As Long
                For tintcount = 1 To 15 Step 1
                    tmpintervalue = 16 * tintcount
                    ' Converting to string and back to Long leaves the product unchanged.
                    tmpintervalue = CLng(CStr(tmpintervalue))
                    If CDbl(identifier_value) = tmpintervalue Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function


    ''' <summary>
    ''' Values from 1 to 4095 match neither branch and are rejected. Above 4096, the loop tries 4096
    ''' × 2 through 4096 × 15, so 8192 is accepted and 30000 is not.
    ''' </summary>
    Private Function bridgepriority_checking(ByVal identifier_value As String) As Boolean
        bridgepriority_checking = False
        Dim tmpintervalue As Long
        Dim tmpvarint As Long = 4096
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 61440 Then
                If CDbl(identifier_value) = 0 Or CDbl(identifier_value) = 4096 Then
                    bridgepriority_checking = True
                ElseIf CDbl(identifier_value) > 4096 Then
                    For tintcount = 2 To 15 Step 1
                        tmpintervalue = 0
                        tmpintervalue = tmpvarint * tintcount
                        tmpintervalue = CLng(CStr(tmpintervalue))
                        If CDbl(identifier_value) = tmpintervalue Then
                            bridgepriority_checking = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Both bounds are inclusive, and the comparison is on CDbl. Whether a fractional value like
    ''' 6.5 gets through therefore depends only on number_check.
    ''' </summary>
    Private Function maxage_checking(ByVal identifier_value As String) As Boolean
        maxage_checking = False
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) >= 6 And CDbl(identifier_value) <= 40 Then
                maxage_checking = True
            End If
        End If
    End Function


    ''' <summary>
    ''' Inclusive range 1 to 10, with the same number_check precondition as the other validators.
    ''' </summary>
    Private Function hellotime_checking(ByVal identifier_value As String) As Boolean
        hellotime_checking = False
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) >= 1 And CDbl(identifier_value) <= 10 Then
                hellotime_checking = True
            End If
        End If
    End Function


    ''' <summary>
    ''' Inclusive range 4 to 30. For example, 15 passes and 3 fails.
    ''' </summary>
    Private Function forwarddelay_checking(ByVal identifier_value As String) As Boolean
        forwarddelay_checking = False
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) >= 4 And CDbl(identifier_value) <= 30 Then
                forwarddelay_checking = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Marking every key as handled blocks typing, so the interface can only be picked from the
    ''' list loaded in fetch_interfacedetails.
    ''' </summary>
    Private Sub cboselinterface_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboselinterface.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Clears the global blnisfrunning when the close reason is UserClosing. Other close reasons
    ''' leave it set.
    ''' </summary>
    Private Sub frmstpconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim mycancel As Boolean = e.Cancel
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
                mycancel = False
        End Select
    End Sub

    Private Sub frmstpconfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fetch_interfacedetails()
    End Sub



    ''' <summary>
    ''' The first column of each interface_details_temp row for the device number is added to the
    ''' combo box. The list is not cleared first, so it relies on being called once per form load.
    ''' </summary>
    Private Sub fetch_interfacedetails()
        Dim tmpdevnum As Integer
        tmpdevnum = function_toretdevicenumber(system_device)
        Dim cmd_answers As OleDb.OleDbCommand
        Dim dbread_ifddetails As OleDb.OleDbDataReader
        cmd_answers = New OleDb.OleDbCommand("select * from interface_details_temp where dev_num=" & tmpdevnum, con)
        dbread_ifddetails = cmd_answers.ExecuteReader
        While dbread_ifddetails.Read
            cboselinterface.Items.Add(dbread_ifddetails.Item(0))
        End While
        dbread_ifddetails.Close()
    End Sub


    ''' <summary>
    ''' Returns the dev_num of the first row whose name matches. With no match, the Integer result
    ''' keeps its default 0, and fetch_interfacedetails then queries dev_num=0.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim cmd_devnum As New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        cmd_devnum.Parameters.AddWithValue("dev_name", If(strtmpdevname, ""))
        Dim dbread_devnum As OleDb.OleDbDataReader = cmd_devnum.ExecuteReader
        If dbread_devnum.HasRows = True Then
            dbread_devnum.Read()
            function_toretdevicenumber = dbread_devnum.Item(0)
        End If
        dbread_devnum.Close()
    End Function

    ''' <summary>
    ''' Closes without sending any command or scoring any answer.
    ''' </summary>
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
