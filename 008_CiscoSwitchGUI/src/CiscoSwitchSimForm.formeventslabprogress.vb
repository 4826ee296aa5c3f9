' Loads MPLS protocol and NAT pool records from a saved configuration text file into database
' tables, and tracks which community device is selected: its host-name column, its device index
' and its command prompt. It also builds the hidden row of lab-progress controls and checks typed
' commands against a lab's correct-answer table. The file readers skip ahead to the section
' markers "mplsdet" and "nat pool", then read one value per line, and a line starting with "EOR"
' ends a record. Device selection always runs fetchhostnameforthe_device before
' fetchdeviceindexfromtable, because the second reads the deviceused field that the first sets.
' Answer checking runs checkfor_useranswers, then checkfor_corans, then update_labanswerstable,
' all keyed on gintlabind and deviceused.
Imports System.Data.OleDb

Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These three arrays run in parallel, one element per lab step, and are filled by
    ''' create_labprogresstextboxes; each ends with one extra unset element.
    ''' </summary>
    Private lblincsteps() As Label
    Private txtlabsteps() As Label
    Private txtincsteps() As TextBox

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

    ''' <summary>
    ''' Values must appear in the file in the same order as the table's columns, and each record
    ''' needs one line per column. Example: lines "10", "True", "lbl", "EOR" build
    ''' "values(?,True,?)" with parameters "10" and "lbl".
    ''' </summary>
    Private Sub mplsdetfromfile(ByVal fname As String)
        Dim strmplsstmt As String = ""
        Dim strvalues As String = ""
        Dim findex, i, intlinlen, intlblcount As Integer
        Dim attribval() As String
        Dim fstream As System.IO.FileStream
        Dim sreader As System.IO.StreamReader
        Dim strline, strdata As String
        Dim oleadaptob As System.Data.OleDb.OleDbCommand
        Dim oledbdataread As System.Data.OleDb.OleDbDataReader
        Dim paramvals As New System.Collections.Generic.List(Of String)

        If System.IO.File.Exists(fname) Then

            fstream = New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            sreader = New System.IO.StreamReader(fstream)
            Try
            ' If the "mplsdet" marker is missing, this loop reads to the end of the file and the
            ' record loop below inserts nothing.
            Do While sreader.Peek <> -1
                strline = sreader.ReadLine()
                strline = Trim(strline)
                If strline = "mplsdet" Then
                    Exit Do
                End If
            Loop
            ' The reader is used only for column names and types, so the comma-separated column
            ' list matches the table's current schema.
            oleadaptob = New OleDbCommand("select * from MPLS_prot_det", con)
            oledbdataread = oleadaptob.ExecuteReader
            oledbdataread.Read()
            intlblcount = oledbdataread.FieldCount - 1
            ReDim attribval(intlblcount)

            For i = 0 To intlblcount
                strmplsstmt = strmplsstmt & oledbdataread.GetName(i) & ","
                attribval(i) = oledbdataread.GetFieldType(i).ToString
            Next
            oledbdataread.Close()
            ' Drops the trailing comma left by the loop, giving e.g. "a,b,c".
            strmplsstmt = Strings.Left(strmplsstmt, Len(strmplsstmt) - 1)
            findex = 0
            Do While sreader.Peek <> -1
                strline = sreader.ReadLine()
                strline = Trim(strline)
                If strline = "nat pool" Then Exit Do
                ' InStr is 1-based and returns 0 when the text is absent, so 1 means the line
                ' starts with "EOR".
                intlinlen = InStr(strline, "EOR")
                If intlinlen = 1 Then
                    'send the insert statement using the oleaddaptob only after trimming the last ','
                    strvalues = Strings.Left(strvalues, Len(strvalues) - 1)
                    ' OleDb binds "?" placeholders by position, so paramvals must be added in the
                    ' same order the "?" marks were appended to strvalues. Each EOR line must have
                    ' at least one value line before it, since trimming an empty strvalues fails.
                    oleadaptob = New OleDbCommand("insert into MPLS_prot_det(" & strmplsstmt & ") values(" & strvalues & ")", con)
                    For Each strdata In paramvals
                        oleadaptob.Parameters.AddWithValue("?", strdata)
                    Next
                    oleadaptob.ExecuteNonQuery()
                    strvalues = ""
                    paramvals.Clear()
                    findex = 0
                Else
                    ' Boolean lines are written into the SQL as literals, and every other value
                    ' goes through a parameter.
                    If strline = "True" Or strline = "False" Then
                        strvalues = strvalues & strline & ","
                    Else
                        strvalues = strvalues & "?,"
                        paramvals.Add(strline)
                    End If
                    findex = findex + 1
                End If
            Loop
            Finally
                sreader.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A temporary rec_index column is added so that each record's row can be addressed. A blank
    ''' row is inserted first, then each value line updates the next column by position. "EOR"
    ''' starts a new blank row. Example: two records give rows 1, 2 and 3. Row 3 is the empty row
    ''' started by the last EOR and is deleted at the end, before the column is dropped. The section
    ''' runs to the end of the file.
    ''' </summary>
    Private Sub natpool_fromfile(ByVal fname As String)
        Dim oleadaptob As System.Data.OleDb.OleDbCommand
        Dim pooldet As System.Data.OleDb.OleDbDataReader
        Dim strline As String = ""
        Dim attribno As Integer = 0
        Dim attribidx As Integer = 0
        Dim rec_id As Integer = 0
        Dim strattbname As String
        Dim sreader As System.IO.StreamReader
        Dim strerorcont As Integer
        If System.IO.File.Exists(fname) Then
            Dim fstream As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            sreader = New System.IO.StreamReader(fstream)
            Do While sreader.Peek <> -1
                strline = sreader.ReadLine()
                strline = Trim(strline)
                If strline = "nat pool" Then Exit Do
            Loop

            attribno = 0
            rec_id = 0
            oleadaptob = New OleDbCommand("ALTER TABLE nat_pool ADD COLUMN rec_index NUMBER ", con)
            oleadaptob.ExecuteNonQuery()
            rec_id = rec_id + 1
            oleadaptob = New OleDbCommand("INSERT INTO nat_pool (rec_index) VALUES (" & rec_id & ")", con)
            oleadaptob.ExecuteNonQuery()
            oleadaptob = New OleDbCommand("select * from nat_pool ", con)
            pooldet = oleadaptob.ExecuteReader
            pooldet.Read()
            ' The added rec_index column is counted in FieldCount, and the attribno < attribidx
            ' test keeps the last field out of the updates; value lines beyond that count are
            ' ignored.
            attribidx = pooldet.FieldCount - 1
            Do While sreader.Peek <> -1
                strline = sreader.ReadLine()
                strline = Trim(strline)
                strerorcont = InStr(strline, "EOR")
                If strerorcont = 1 Then
                    strerorcont = 0
                    attribno = 0
                    rec_id = rec_id + 1
                    'write insert_statement
                    oleadaptob = New OleDbCommand("INSERT INTO nat_pool (rec_index) VALUES (" & rec_id & ")", con)
                    oleadaptob.ExecuteNonQuery()
                Else
                    'assign the attribname and attribvalue to a sql update statement 
                    'one at a time
                    If attribno < attribidx Then
                        strattbname = pooldet.GetName(attribno)
                        If strline = "True" Or strline = "False" Then
                            ' True and False go into the SQL as literals. Other values are bound
                            ' as a parameter, but the column name is always joined in as text.
                            oleadaptob = New OleDbCommand("UPDATE nat_pool SET " & strattbname & "  = " & strline & " WHERE rec_index = " & rec_id, con)
                            oleadaptob.ExecuteNonQuery()
                        Else
                            oleadaptob = New OleDbCommand("UPDATE nat_pool SET " & strattbname & "  = ? WHERE rec_index = " & rec_id, con)
                            oleadaptob.Parameters.AddWithValue("?", strline)
                            oleadaptob.ExecuteNonQuery()
                        End If

                        attribno = attribno + 1
                    End If
                End If
            Loop
            sreader.Close()

            pooldet.Close()
            ' Removes the trailing row that the final EOR inserted, which received no values.
            oleadaptob = New OleDbCommand("DELETE * from nat_pool where rec_index = " & rec_id, con)
            oleadaptob.ExecuteNonQuery()
            oleadaptob = New OleDbCommand("ALTER TABLE nat_pool DROP COLUMN rec_index ", con)
            oleadaptob.ExecuteNonQuery()
        End If
        oleadaptob = Nothing
    End Sub

    Private Function check_devselected() As Boolean
        ' Rejects both an empty selection and the "[SELECT]" placeholder item. On success it
        ' refreshes the host-name column, device index and prompt the same way a selection change
        ' does.
        If cbocomumember.SelectedIndex > -1 And cbocomumember.SelectedItem <> String.Empty And cbocomumember.SelectedItem <> "[SELECT]" Then
            check_devselected = True
            device = cbocomumember.Text
            fetchhostnameforthe_device()
            fetchdeviceindexfromtable()
        Else
            check_devselected = False
            MsgBox("Please select the device from community member list")
        End If
    End Function

    ''' <summary>
    ''' The HostName row has one column per device, each holding that device's host name. The column
    ''' whose value equals the selected text is stored as deviceused. If no column matches,
    ''' deviceused keeps its previous value.
    ''' </summary>
    Private Sub fetchhostnameforthe_device()
        Dim oleadaptob As System.Data.OleDb.OleDbCommand
        Dim oledbdataread As System.Data.OleDb.OleDbDataReader
        Dim tblcols As Integer

        Dim i As Integer
        oleadaptob = New OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", con)
        oledbdataread = oleadaptob.ExecuteReader
        oledbdataread.Read()
        tblcols = oledbdataread.FieldCount
        ' In switchvariables every column after the first is a device, and a match is also saved
        ' as prevdev and prevdevused. Other tables are scanned only at even positions from 2, i.e.
        ' columns 2, 4, 6 and so on.
        If swvblestbl = "switchvariables" Then
            For i = 1 To tblcols - 1
                If oledbdataread.Item(i) = device Then
                    deviceused = oledbdataread.GetName(i)
                    prevdev = device
                    prevdevused = deviceused
                    Exit For
                End If
            Next
        Else
            For i = 2 To tblcols - 1 Step 2
                If oledbdataread.Item(i) = device Then
                    deviceused = oledbdataread.GetName(i)
                    Exit For
                End If
            Next
        End If
        oledbdataread.Close()
    End Sub


    ''' <summary>
    ''' Looks up the device row by column name; field 0 is the device index and field 1 the
    ''' category. If no row is found, dev_used_ind and device_cat keep their earlier values, and the
    ''' prompt is still recomputed from them.
    ''' </summary>
    Private Sub fetchdeviceindexfromtable()
        Dim oleadaptob As System.Data.OleDb.OleDbCommand
        Dim oledbdataread As System.Data.OleDb.OleDbDataReader
        oleadaptob = New OleDbCommand("select * from device where Device_Name = ?", con)
        oleadaptob.Parameters.AddWithValue("?", deviceused)
        oledbdataread = oleadaptob.ExecuteReader
        If oledbdataread.HasRows Then
            oledbdataread.Read()
            dev_used_ind = oledbdataread.Item(0)
            device_cat = oledbdataread.Item(1)
        End If
        oledbdataread.Close()
        'assign the prompt value based on the device break
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device & ":"
        Else
            prompt = ">"
            prompt1 = device & ">"
        End If
    End Sub

    ''' <summary>
    ''' Works the other way from fetchhostnameforthe_device: it maps a reference id to a column name
    ''' through fetch_devname, then reads that column's value in the hostname row. The column names
    ''' are compared case-insensitively. Only the first returned row is examined, and "" is returned
    ''' when no row or column matches.
    ''' </summary>
    Private Function fetchhostname(ByVal intrefid As Integer) As String
        Dim strhostname As String = ""
        Dim devicename As DataTable = New DataTable
        Dim nameofdevice As String
        Dim oledadapter As OleDb.OleDbDataAdapter
        Dim tabcolid As DataColumn
        Dim tabrowid As DataRow
        nameofdevice = fetch_devname(intrefid)
        oledadapter = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", con)
        oledadapter.Fill(devicename)
        For Each tabrowid In devicename.Rows
            For Each tabcolid In devicename.Columns
                If StrComp(tabcolid.ColumnName, nameofdevice, CompareMethod.Text) = 0 Then
                    strhostname = tabrowid(tabcolid)
                    Exit For
                End If
            Next

            Exit For
        Next

        fetchhostname = strhostname
    End Function


    Private Sub butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexit.Click
        Me.Close()
    End Sub

    Private Sub butconfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butconfigure.Click
        ' The navigation panel and configuration tree stay disabled from Load until this button is
        ' pressed.
        navpanel1.Enabled = True
        trdevconf.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Ticks once per second, since Load sets the interval to 1000 ms.
        lbltime.Text = Now.ToString("HH:mm:ss")
    End Sub

    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        Dim newfrmnetworkdgm As frmnetworkdgm
        ' The diagram opens modally and only when no other form is running and the console is
        ' closed. Once it is dismissed, gblnnetdgmclose is reset to False.
        If blnisfrunning = False And gblnconsole = False Then
            newfrmnetworkdgm = New frmnetworkdgm
            newfrmnetworkdgm.ShowDialog()


            If gblnnetdgmclose = False Then
            ElseIf gblnnetdgmclose = True Then
                gblnnetdgmclose = False
            End If
        Else
            MsgBox("Please close the opened form", MsgBoxStyle.OkOnly, "CYDEVEX")
        End If
    End Sub

    Private Sub cbocomumember_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbocomumember.KeyPress
        ' Marking every key press as handled blocks typing, so a device can only be picked from
        ' the list.
        e.Handled = True
    End Sub

    Private Sub cbocomumember_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbocomumember.SelectedIndexChanged
        device = cbocomumember.Text
        fetchhostnameforthe_device()
        fetchdeviceindexfromtable()
    End Sub

    Private Sub butconsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butconsole.Click
        Dim newfrmconsole As frmconsole

        ' The console opens non-modally. gblnconsole is set first so that a second console or the
        ' network diagram cannot be opened while it is open. Device configuration is disabled for
        ' that time.
        If blnisfrunning = False And gblnconsole = False Then
            gblnconsole = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            newfrmconsole = New frmconsole
            newfrmconsole.Show()
        Else
            MsgBox("Please close the any other opened form or already opened", MsgBoxStyle.OkOnly, "CYDEVEX")
        End If


    End Sub

  ''' <summary>
  ''' Order matters here: create_labprogresstextboxes must run before procto_visinviscontrols, which
  ''' indexes the arrays it fills.
  ''' </summary>
  Private Sub frmciscoswsimgui_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    blnisfrunning = False
    ProgressBar1.Visible = False
    blnbutendis = False
    lbldate.Text = Date.Now.ToString("dddd, MMMM dd, yyyy")
    Timer1.Enabled = True
    Timer1.Interval = 1000
    fetch_defdetails()
    trdevconf.Enabled = False
    navpanel1.Enabled = False
    fetchdevice_detailsincommunity()
    filldevin_combobox()
    ReDim ipaddarr(0)
    create_labprogresstextboxes()
    procto_visinviscontrols()
    ' Clears lab_reset on every row of Lab_DemoGUIExercises at each startup.
    Dim Licensecmd As New System.Data.OleDb.OleDbCommand("update Lab_DemoGUIExercises set lab_reset=no", con)
    Licensecmd.ExecuteNonQuery()
  End Sub

  ''' <summary>
  ''' Builds ten step groups in Panel4, each a small label and a numbered step label on the row at
  ''' top 14, with a read-only textbox under the step label at top 28. Each group is positioned 2
  ''' pixels to the right of the previous step label. All controls start hidden.
  ''' </summary>
  Private Sub create_labprogresstextboxes()
        Dim lp As Integer = 0
        Dim xpos As Single
        Dim ypos As Single
        ReDim txtlabsteps(0)
        ReDim txtincsteps(0)
        ReDim lblincsteps(0)
        xpos = 134
        ypos = 3
        For lp = 0 To 9
            txtlabsteps(lp) = New Label
            txtincsteps(lp) = New TextBox
            lblincsteps(lp) = New Label
            txtlabsteps(lp).Name = "txtlabsteps" & lp + 1
            txtincsteps(lp).Name = "txtincsteps" & lp + 1
            lblincsteps(lp).Name = "lblincsteps" & lp + 1
            lblincsteps(lp).AutoSize = True
            txtlabsteps(lp).Size = New System.Drawing.Size(10, 20)
            txtincsteps(lp).Size = New System.Drawing.Size(5, 16)
            txtincsteps(lp).BorderStyle = BorderStyle.Fixed3D
            lblincsteps(lp).Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular)
            txtlabsteps(lp).Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular)
            txtincsteps(lp).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)


            txtlabsteps(lp).AutoSize = True
            txtlabsteps(lp).BorderStyle = BorderStyle.FixedSingle
            txtincsteps(lp).ReadOnly = True
            txtincsteps(lp).BackColor = Color.White

            If lp = 0 Then
                lblincsteps(lp).Left = lbllabsteps.Left + lbllabsteps.Width + 10
                lblincsteps(lp).Top = 14
                txtlabsteps(lp).Top = 14
                txtlabsteps(lp).Left = lblincsteps(lp).Left + lblincsteps(lp).Width + 2

                txtincsteps(lp).Top = 28
                txtincsteps(lp).Left = txtlabsteps(lp).Left
            Else
                txtlabsteps(lp).Top = 14
                lblincsteps(lp).Top = 14
                ' Chains from the previous step label's right edge plus a 2-pixel gap, so each
                ' group's position depends on the one before it.
                lblincsteps(lp).Left = txtlabsteps(lp - 1).Left + txtlabsteps(lp - 1).Width + 2
                txtlabsteps(lp).Left = lblincsteps(lp).Left + lblincsteps(lp).Width + 2
                txtincsteps(lp).Top = 28
                ' Works out to the same left as txtlabsteps(lp) on the line above, so each textbox
                ' sits directly under its step label.
                txtincsteps(lp).Left = txtlabsteps(lp - 1).Left + txtlabsteps(lp - 1).Width + 2 + lblincsteps(lp).Width + 2
            End If
            txtlabsteps(lp).Visible = False
            txtincsteps(lp).Visible = False
            lblincsteps(lp).Visible = False
            Panel4.Controls.Add(txtlabsteps(lp))
            Panel4.Controls.Add(txtincsteps(lp))
            Panel4.Controls.Add(lblincsteps(lp))
            ' The arrays grow by one on each pass, so after ten passes UBound is 10 and the last
            ' element stays Nothing.
            ReDim Preserve txtincsteps(UBound(txtincsteps) + 1)
            ReDim Preserve txtlabsteps(UBound(txtlabsteps) + 1)
            ReDim Preserve lblincsteps(UBound(lblincsteps) + 1)
        Next
    End Sub

  Private Sub procto_visinviscontrols()
    Dim i As Integer
    lbllabsteps.Visible = False
        ' Stops at UBound - 1 to skip the trailing unset element left by
        ' create_labprogresstextboxes.
        For i = 0 To UBound(txtincsteps) - 1
            txtlabsteps(i).Visible = False
            txtincsteps(i).Visible = False
        Next i

    ' Setting row 5 to 0 percent collapses the sixth row of the layout, which hides the
    ' lab-progress area.
    TableLayoutPanel1.RowStyles.Item(5).SizeType = SizeType.Percent
    TableLayoutPanel1.RowStyles.Item(5).Height = 0

    intlabattemptedcnt = 0
    intlabattemptedcnt = 0
        gintprevlabind = 0

  End Sub

  ''' <summary>
  ''' gblnlabsuccess is reset on each call and set again only by update_labanswerstable. Each
  ''' correct answer for this lab and device that equals the typed command is marked as answered.
  ''' When that makes every answer for the device marked, the lab result is recorded.
  ''' </summary>
  Private Sub checkfor_useranswers(ByVal strcmdtyped As String)
    Dim oleadaptob As OleDb.OleDbCommand
    Dim oledbdataread As System.Data.OleDb.OleDbDataReader
    Dim strcorans, strdev As String

    gblnlabsuccess = False
    oleadaptob = New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
    oleadaptob.Parameters.AddWithValue("?", deviceused)
    oledbdataread = oleadaptob.ExecuteReader
    Do While oledbdataread.Read()
      ' Field 1 holds the device name and field 3 the correct answer text.
      strdev = oledbdataread.Item(1)
      strcorans = oledbdataread.Item(3)
      If strdev = deviceused Then
        If strcmdtyped = strcorans Then
          oleadaptob = New OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
          oleadaptob.Parameters.AddWithValue("?", deviceused)
          oleadaptob.Parameters.AddWithValue("?", strcorans)
          oleadaptob.ExecuteNonQuery()
          If checkfor_corans() Then
            update_labanswerstable()
          End If
        End If
      End If
    Loop
    oledbdataread.Close()
  End Sub

  ''' <summary>
  ''' Returns True when the count of all answer rows for the lab and device equals the count already
  ''' marked yes. Example: with 3 rows and 2 marked it returns False, and the third mark makes it
  ''' True.
  ''' </summary>
  Private Function checkfor_corans() As Boolean
    Dim oleadaptob As OleDb.OleDbCommand
    Dim oledbdataread As System.Data.OleDb.OleDbDataReader
    Dim intallanswers, intanswers As Integer
    oleadaptob = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
    oleadaptob.Parameters.AddWithValue("?", deviceused)
    oledbdataread = oleadaptob.ExecuteReader
    oledbdataread.Read()
    intallanswers = oledbdataread.Item(0)
    oledbdataread.Close()
    oleadaptob = New OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
    oleadaptob.Parameters.AddWithValue("?", deviceused)
    oledbdataread = oleadaptob.ExecuteReader
    oledbdataread.Read()
    intanswers = oledbdataread.Item(0)
    oledbdataread.Close()
    If intallanswers = intanswers Then Return True Else Return False

  End Function

  ''' <summary>
  ''' Success is reported only once per lab and device: when labsuccess is already yes,
  ''' gblnlabsuccess stays False. If no answer row exists, blnsuccess keeps its default False, so
  ''' success is still flagged and the update changes no rows.
  ''' </summary>
  Private Sub update_labanswerstable()
    Dim oleadaptob As OleDb.OleDbCommand
    Dim oledbdataread As System.Data.OleDb.OleDbDataReader
    Dim blnsuccess As Boolean
    oleadaptob = New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=" & gintlabind & " and devname=?", con)
    oleadaptob.Parameters.AddWithValue("?", deviceused)
    oledbdataread = oleadaptob.ExecuteReader
    If oledbdataread.HasRows Then
      oledbdataread.Read()
      blnsuccess = oledbdataread.Item(0)
    End If
    oledbdataread.Close()
    If blnsuccess = False Then
      gblnlabsuccess = True
      oleadaptob = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
      oleadaptob.Parameters.AddWithValue("?", deviceused)
      oleadaptob.ExecuteNonQuery()
    End If
  End Sub
End Class
