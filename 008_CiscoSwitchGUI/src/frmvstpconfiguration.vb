''' <summary>
''' Windows form that sets spanning-tree options for the device named by deviceused, using the
''' shared OleDb connection con for every query. On load it resolves the device number by name,
''' fills the VLAN list from vlan_info and sets the check boxes and mode from stp_info. OK sends an
''' uplinkfast command through the globals prompt and query_rec and multicmdlevelcheck2, then grades
''' that choice against LabDemoGUI_CorAnswers. When every answer row for the lab and device is
''' flagged, the lab is marked successful in Lab_DemoGUIAnswers and gblnlabsuccess is raised.
''' </summary>
Public Class frmvstpconfiguration

    Private Sub cbostpmode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbostpmode.KeyPress
        ' Discarding every key press stops typed text, so the mode can only be picked from the
        ' list items.
        e.Handled = True
    End Sub

    Private Sub frmvstpconfiguration_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            ' Only a user-initiated close clears blnisfrunning; other close reasons, such as
            ' application exit or system shutdown, leave it as it was.
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvstpconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' to load the vlan ids to the combobox...
        fetch_vlandetails()
        'fecth and load pvst info
        fetc_pvstdetails()
    End Sub


    ''' <summary>
    ''' Each of the two loaders runs its own device lookup, so the device index query runs twice per
    ''' load.
    ''' </summary>
    Private Sub fetc_pvstdetails()
        Dim strsqlstring As String
        Dim sqlcmd As OleDb.OleDbCommand
        Dim sqlrecset As OleDb.OleDbDataReader
        Dim conf_stpuplinkfast, conf_stpbackbonefast, conf_stpportfast As Boolean, conf_stpmode As String = ""
        Dim intdevindex As Integer
        'read device info
        intdevindex = functoret_devindex() 'devnum from dev table
        'fetch stp info
        strsqlstring = "select * from stp_info" & " where devnum=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@devnum", intdevindex)
        ' When no stp_info row exists, the three flags stay False and the mode stays "", which
        ' clears every check box and still selects "pvst" below.
        sqlrecset = sqlcmd.ExecuteReader()
        If sqlrecset.HasRows Then
            sqlrecset.Read()
            'read the stored settings
            conf_stpuplinkfast = sqlrecset(11)
            conf_stpbackbonefast = sqlrecset(12)
            conf_stpportfast = sqlrecset(13)
            conf_stpmode = sqlrecset(14)
        End If
        sqlrecset.Close()
        If conf_stpuplinkfast = True Then
            chkuplinkfast.Checked = True
        Else
            chkuplinkfast.Checked = False
        End If

        If conf_stpbackbonefast = True Then
            chkbackbonefast.Checked = True
        Else
            chkbackbonefast.Checked = False
        End If

        If conf_stpportfast = True Then
            chkportfast.Checked = True
        Else
            chkportfast.Checked = False
        End If
        ' Any stored mode other than "UA" shows "pvst", including the empty default; with "UA" the
        ' combobox keeps whatever text it already had.
        If conf_stpmode <> "UA" Then
            cbostpmode.Text = "pvst"
        End If

    End Sub

    Private Sub fetch_vlandetails()
        'to fetch and display vlan details
        Dim strsqlstring As String
        Dim sqlcmd As OleDb.OleDbCommand
        Dim sqlrecset As OleDb.OleDbDataReader
        Dim intdevindex As Integer
        'read device info
        intdevindex = functoret_devindex() 'devnum from dev table
        ' VLAN 1 is always listed first, even with no vlan_info rows; if the table also holds VLAN
        ' 1, it appears twice.
        cbovlanid.Items.Clear()
        cbovlanid.Items.Add(1)
        strsqlstring = "select * from vlan_info" & " where ref_dev=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@ref_dev", intdevindex)
        sqlrecset = sqlcmd.ExecuteReader()
        Dim intnum As Integer
        While (sqlrecset.Read())
            ' Column 0 of each vlan_info row supplies the VLAN number shown.
            intnum = sqlrecset(0)
            cbovlanid.Items.Add(intnum)
        End While
        sqlrecset.Close()

    End Sub

    ''' <summary>
    ''' Returns column 0 of the first row in the table named by swdevtbl whose dev_name equals
    ''' deviceused, or 0 when no row matches, so later queries then filter on device 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim str_sqlstring As String
        Dim sql_cmnd As OleDb.OleDbCommand
        Dim sql_recset As OleDb.OleDbDataReader
        Dim int_devdevindx As Integer 'store returning values
        'query creation
        str_sqlstring = ("SELECT * from " & swdevtbl & " where dev_name = ? ")
        sql_cmnd = New OleDb.OleDbCommand(str_sqlstring, con)
        sql_cmnd.Parameters.AddWithValue("@dev_name", deviceused)
        sql_recset = sql_cmnd.ExecuteReader()
        'read device index
        If sql_recset.HasRows Then
            sql_recset.Read()
            int_devdevindx = sql_recset(0)
        End If
        sql_recset.Close()
        Return int_devdevindx 'returning the device index
    End Function


    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpuservalue As String = ""

        ' Exactly one of the two commands is always sent at the config prompt, and the matching
        ' "enable#uplinkfast" or "disable#uplinkfast" string is what gets graded.
        If chkuplinkfast.Checked = True Then
            prompt = "(config)#"
            query_rec = "spanning-tree uplinkfast"
            Call multicmdlevelcheck2()
            tmpuservalue = "enable#uplinkfast"
            checkfor_userans(tmpuservalue)
        Else
            prompt = "(config)#"
            query_rec = "no spanning-tree uplinkfast"
            Call multicmdlevelcheck2()
            tmpuservalue = "disable#uplinkfast"
            checkfor_userans(tmpuservalue)

        End If
        ' Backbonefast, portfast, mode and VLAN are never applied; the notice appears only when
        ' uplinkfast is off and one of them is set, and when uplinkfast is on they are ignored
        ' without a message.
        If chkuplinkfast.Checked = False And (chkbackbonefast.Checked = True Or chkportfast.Checked = True Or cbostpmode.Text <> "" Or cbovlanid.Text <> "") Then
            MsgBox("This feature is not available in demo version", MsgBoxStyle.OkOnly, "VSTP Configuration")

        End If
        Me.Close()


    End Sub

    ''' <summary>
    ''' Marks the answer row matched by the user's command and, once all rows for the lab and device
    ''' are marked, records lab success.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim strsqlstring As String
        Dim sqlcmd As OleDb.OleDbCommand
        Dim sqlrecset As OleDb.OleDbDataReader
        Dim strdbdevname, strdbquestion, strdbcorans, strdbchoice1, strdbchoice2, strdbchoice3, strdbchoice4 As String
        ' Reset first so the flag ends True only when this call itself leads to a first-time
        ' success update.
        gblnlabsuccess = False
        strsqlstring = "select * from LabDemoGUI_CorAnswers where labind=? and devname=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
        sqlcmd.Parameters.AddWithValue("@devname", deviceused)
        sqlrecset = sqlcmd.ExecuteReader()
        While sqlrecset.Read()

            'extracting values from sqlrecord set
            strdbdevname = sqlrecset(1)
            strdbcorans = sqlrecset(2)
            strdbchoice1 = sqlrecset(3)
            strdbchoice2 = sqlrecset(5)

            If strdbdevname = deviceused Then
                ' UCase on both sides makes the match case-insensitive, for example
                ' "enable#uplinkfast" matches a stored "ENABLE#UPLINKFAST".
                If UCase(tmpuservalue) = UCase(strdbchoice1) Then
                    ' The row to flag is chosen by comparing its corans column with the column-3
                    ' value that just matched.
                    Dim str As String = "update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?"
                    sqlcmd = New OleDb.OleDbCommand(str, con)
                    sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
                    sqlcmd.Parameters.AddWithValue("@devname", deviceused)
                    sqlcmd.Parameters.AddWithValue("@corans", strdbchoice1)
                    sqlcmd.ExecuteNonQuery()
                    ' to check all possibile answers for the lab are given right
                    If checkfor_corans() = True Then
                        'if all given as true then
                        'to update the status... successfull on Lab_labansinfo table
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        sqlrecset.Close()

    End Sub
    ''' <summary>
    ''' Compares the total answer rows for the lab and device with those whose userans is yes; for
    ''' example, 3 rows with 2 flagged gives False, and flagging the third gives True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim strsqlstring As String
        Dim sqlcmd As OleDb.OleDbCommand
        Dim sqlrecset As OleDb.OleDbDataReader
        Dim intcountofquestions, intcountofuserans As Integer
        'this function is to return the lab user answers are correct or not
        'check whether all possibile asnwers given true in table lab_demogui_corans
        'count the no of providsd possibile asnwers
        strsqlstring = "select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
        sqlcmd.Parameters.AddWithValue("@devname", deviceused)
        sqlrecset = sqlcmd.ExecuteReader()
        sqlrecset.Read()
        intcountofquestions = sqlrecset(0)
        sqlrecset.Close()
        'count the no of userans as true
        strsqlstring = "SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
        sqlcmd.Parameters.AddWithValue("@devname", deviceused)
        sqlrecset = sqlcmd.ExecuteReader()
        sqlrecset.Read()
        intcountofuserans = sqlrecset(0)
        sqlrecset.Close()
        'To check whether all user answer are correct
        If intcountofquestions = intcountofuserans Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets labsuccess for the lab and device only if it is not already set, so gblnlabsuccess
    ''' signals only the first transition to success.
    ''' </summary>
    Private Sub update_labanswerstable()
        'to update the status of labs in the table
        Dim sqlcmd As OleDb.OleDbCommand
        Dim strsqlstring As String
        Dim sqlrecset As OleDb.OleDbDataReader
        Dim blnlabstatus As Boolean
        strsqlstring = "select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?"
        sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
        sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
        sqlcmd.Parameters.AddWithValue("@devname", deviceused)
        sqlrecset = sqlcmd.ExecuteReader()
        ' With no matching row, blnlabstatus stays False, so the flag is raised and the update
        ' runs but changes no row.
        If sqlrecset.HasRows Then
            sqlrecset.Read()
            blnlabstatus = sqlrecset(0)
        End If
        sqlrecset.Close()
        'update lab record if record is not yet been updated
        If blnlabstatus = False Then
            gblnlabsuccess = True
            strsqlstring = "update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?"
            sqlcmd = New OleDb.OleDbCommand(strsqlstring, con)
            sqlcmd.Parameters.AddWithValue("@labind", gintlabind)
            sqlcmd.Parameters.AddWithValue("@devname", deviceused)
            sqlcmd.ExecuteNonQuery()
        End If
    End Sub

    Private Sub cbovlanid_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbovlanid.KeyPress
        e.Handled = True
    End Sub
End Class
