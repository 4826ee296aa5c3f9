''' <summary>
''' Shows simulated switch command output in a read-only window, with the view chosen by a short
''' code passed to the constructor. On load the code is mapped to a show command, which runs through
''' condfor_commandtyped; the text that routine leaves in consolertftext is copied into the text
''' box. The command is then checked against the stored correct answers for the current lab
''' (gintlabind) and device (system_device). A matching answer is flagged in LabDemoGUI_CorAnswers,
''' and once every answer for that lab and device is flagged, Lab_DemoGUIAnswers is marked
''' successful and gblnlabsuccess is raised. The terse view also fills a drop-down with the device's
''' interfaces, and picking one runs a per-interface command.
''' </summary>
Public Class frminterfaceinformation

    ''' <summary>
    ''' View code from the constructor; read only in Load, so it must be set before the form is
    ''' shown.
    ''' </summary>
    Dim strinterfaceinfo As String
    Public Sub New(ByVal strintinfo As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strinterfaceinfo = strintinfo
    End Sub
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub frminterfaceinformation_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close itself is never cancelled here; only a user-initiated close clears the shared
        ' blnisfrunning flag.
        Dim blncancel As Boolean = e.Cancel
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
                blncancel = False
        End Select

    End Sub

    Private Sub frminterfaceinformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strtmpcmdtyped As String
        ' prompt is shared state used by the command handling, so it is reset to ">" before any
        ' command runs from this form.
        prompt = ">"
        lblinterface.Visible = False
        cbointerface.Visible = False

        ' A code matching no case leaves the text box empty, runs no answer check and keeps the
        ' designer title, as "ib" and "it" also do.
        Select Case strinterfaceinfo
            Case Is = "ib"
                strtmpcmdtyped = "show interfaces brief"
                condfor_commandtyped(strtmpcmdtyped)
                ' Output is read from consolertftext only after condfor_commandtyped returns, so
                ' the call must come first.
                txtintefaceinfo.Text = consolertftext

                'to check for user answers
                checkfor_useranswers(strtmpcmdtyped)
            Case Is = "it"
                strtmpcmdtyped = "show interfaces terse"
                condfor_commandtyped(strtmpcmdtyped)
                txtintefaceinfo.Text = consolertftext

                ' Only the terse view offers per-interface drill-down, so the drop-down stays
                ' hidden for the other codes.
                lblinterface.Visible = True
                cbointerface.Visible = True

                'fetch interfaces from the database and populate it to the drop down
                fetch_interfacedetails()

                'to check for user answers
                checkfor_useranswers(strtmpcmdtyped)

            Case Is = "ipv6n"
                Me.Text = "IPV6 Neighbors"
                strtmpcmdtyped = "show ipv6 neighbors"
                condfor_commandtyped(strtmpcmdtyped)
                txtintefaceinfo.Text = consolertftext

                'to check for user answers
                checkfor_useranswers(strtmpcmdtyped)
            Case Is = "poe"
                Me.Text = "POE Interface Information"

                strtmpcmdtyped = "show poe interface"
                condfor_commandtyped(strtmpcmdtyped)
                txtintefaceinfo.Text = consolertftext

                'to check for user answers
                checkfor_useranswers(strtmpcmdtyped)

            Case Is = "vlan"
                Me.Text = "VLAN Information"
                strtmpcmdtyped = "show vlans"
                condfor_commandtyped(strtmpcmdtyped)
                txtintefaceinfo.Text = consolertftext

                'to check for user answers
                checkfor_useranswers(strtmpcmdtyped)

        End Select

        ' Puts the caret at the start so long output opens scrolled to the top.
        txtintefaceinfo.SelectionStart = 0
    End Sub
    ''' <summary>
    ''' Clears gblnlabsuccess first, so it ends True only when this very call completes the lab.
    ''' Each stored answer row for the lab and device is compared to the typed command by exact
    ''' string equality; column 1 is the device name and column 3 the correct answer. On a match,
    ''' every row with that lab, device and answer gets userans set true, and completion is
    ''' rechecked.
    ''' </summary>
    Private Sub checkfor_useranswers(ByVal cmdtyped As String)
        gblnlabsuccess = False

        Dim strdevname As String
        Dim strcorans As String
        Dim cmdto_fetchcorans As OleDb.OleDbCommand
        cmdto_fetchcorans = New OleDb.OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        cmdto_fetchcorans.Parameters.AddWithValue("?", gintlabind)
        cmdto_fetchcorans.Parameters.AddWithValue("?", If(system_device, ""))

        Dim datareadercmdto_fetchcorans As OleDb.OleDbDataReader
        datareadercmdto_fetchcorans = cmdto_fetchcorans.ExecuteReader
        Do While datareadercmdto_fetchcorans.Read
            strdevname = datareadercmdto_fetchcorans.Item(1)
            strcorans = datareadercmdto_fetchcorans.Item(3)

            If strdevname = system_device Then
                If cmdtyped = strcorans Then
                    Dim cmdtoupdate As New OleDb.OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", Connection)
                    cmdtoupdate.Parameters.AddWithValue("?", gintlabind)
                    cmdtoupdate.Parameters.AddWithValue("?", If(system_device, ""))
                    cmdtoupdate.Parameters.AddWithValue("?", If(strcorans, ""))
                    cmdtoupdate.ExecuteNonQuery()

                    'check for completeness of the lab, updates the labanswers table if lab is complete
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop

        datareadercmdto_fetchcorans.Close()
    End Sub

    ''' <summary>
    ''' Counts all answer rows for the lab and device, then those already flagged, and reports
    ''' completion when the counts are equal. Example: 3 rows with 2 flagged gives 3 vs 2, so False;
    ''' flagging the third gives 3 vs 3, so True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim intnoofspecified_corans As Integer

        Dim cmdtofetch_totnoofcorans As New OleDb.OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        cmdtofetch_totnoofcorans.Parameters.AddWithValue("?", gintlabind)
        cmdtofetch_totnoofcorans.Parameters.AddWithValue("?", If(system_device, ""))
        Dim rdrtofetch_totnoofcorans As OleDb.OleDbDataReader
        rdrtofetch_totnoofcorans = cmdtofetch_totnoofcorans.ExecuteReader
        rdrtofetch_totnoofcorans.Read()
        intnoofspecified_corans = rdrtofetch_totnoofcorans.Item(0)
        rdrtofetch_totnoofcorans.Close()

        Dim intnoofthe_useransanswered As Integer
        Dim cmdtofetchthe_useransanswered As New OleDb.OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", Connection)
        cmdtofetchthe_useransanswered.Parameters.AddWithValue("?", gintlabind)
        cmdtofetchthe_useransanswered.Parameters.AddWithValue("?", If(system_device, ""))
        Dim datareadercmdtofetchthe_useransanswered As OleDb.OleDbDataReader
        datareadercmdtofetchthe_useransanswered = cmdtofetchthe_useransanswered.ExecuteReader
        datareadercmdtofetchthe_useransanswered.Read()
        intnoofthe_useransanswered = datareadercmdtofetchthe_useransanswered.Item(0)
        datareadercmdtofetchthe_useransanswered.Close()

        If intnoofspecified_corans = intnoofthe_useransanswered Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads the lab's current success flag. If no row exists, blnlabsuccess stays False, so
    ''' gblnlabsuccess is set and the update runs but changes no row. If the lab was already
    ''' successful, nothing happens and gblnlabsuccess keeps the False set by checkfor_useranswers,
    ''' so it signals only the first completion.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim datareaderlabsuccess As OleDb.OleDbDataReader
        Dim blnlabsuccess As Boolean
        Dim cmdtofetch_labsuccess As New OleDb.OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", Connection)
        cmdtofetch_labsuccess.Parameters.AddWithValue("?", gintlabind)
        cmdtofetch_labsuccess.Parameters.AddWithValue("?", If(system_device, ""))
        datareaderlabsuccess = cmdtofetch_labsuccess.ExecuteReader
        If datareaderlabsuccess.HasRows Then
            datareaderlabsuccess.Read()
            blnlabsuccess = datareaderlabsuccess.Item(0)
        End If
        datareaderlabsuccess.Close()
        If blnlabsuccess = False Then

            gblnlabsuccess = True

            Dim cmdtoupdate_labanswer As New OleDb.OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", Connection)
            cmdtoupdate_labanswer.Parameters.AddWithValue("?", gintlabind)
            cmdtoupdate_labanswer.Parameters.AddWithValue("?", If(system_device, ""))
            cmdtoupdate_labanswer.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Cleared first so reloading does not duplicate entries. Each row's first column becomes one
    ''' list item.
    ''' </summary>
    Private Sub fetch_interfacedetails()
        cbointerface.Items.Clear()

        Dim intdevicenumber As Integer
        Dim cmdtofetch_interfaces As OleDb.OleDbCommand
        Dim datareadercmdtofetch_interfaces As OleDb.OleDbDataReader

        ' Interfaces are stored by device number, so the device name is first translated through
        ' dev_names.
        intdevicenumber = function_toretdevicenumber(system_device)

        cmdtofetch_interfaces = New OleDb.OleDbCommand("select * from interface_details_temp where dev_num=?", Connection)
        cmdtofetch_interfaces.Parameters.AddWithValue("?", intdevicenumber)
        datareadercmdtofetch_interfaces = cmdtofetch_interfaces.ExecuteReader()
        Do While datareadercmdtofetch_interfaces.Read()
            cbointerface.Items.Add(datareadercmdtofetch_interfaces.Item(0))
        Loop

        datareadercmdtofetch_interfaces.Close()

    End Sub

    ''' <summary>
    ''' Returns 0 when no dev_names row matches the name; a null name is looked up as the empty
    ''' string.
    ''' </summary>
    Private Function function_toretdevicenumber(strtmpdevname As String) As Integer
        Dim cmdtoretdevicenumber As OleDb.OleDbCommand
        Dim intdevnum As Integer
        Dim datareaderfunction_toretdevicenumber As OleDb.OleDbDataReader
        cmdtoretdevicenumber = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", Connection)
        cmdtoretdevicenumber.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        datareaderfunction_toretdevicenumber = cmdtoretdevicenumber.ExecuteReader()
        If datareaderfunction_toretdevicenumber.HasRows = True Then
            datareaderfunction_toretdevicenumber.Read()
            intdevnum = datareaderfunction_toretdevicenumber.Item(0)
        End If
        datareaderfunction_toretdevicenumber.Close()
        Return intdevnum
    End Function
    Private Sub cbointerface_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbointerface.KeyPress
        ' Swallows typed keys so an interface can only be picked from the list, never typed.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Selecting an interface named X runs "show interfaces X terse" and replaces the text box
    ''' contents. Unlike the load path, this command is not checked against the lab answers.
    ''' </summary>
    Private Sub cbointerface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbointerface.SelectedIndexChanged

        Dim strselinterfacetmp As String
        Dim strtmpcmdtyped As String
        strselinterfacetmp = ""
        prompt = ">"

        ' Skips the empty selection, such as the one left after the list is cleared.
        If cbointerface.Text <> "" Then
            strselinterfacetmp = cbointerface.Text
            strtmpcmdtyped = "show interfaces " & strselinterfacetmp & " terse"
            condfor_commandtyped(strtmpcmdtyped)
            txtintefaceinfo.Text = consolertftext
        End If

    End Sub
End Class
