' Edits a simulated switch's hostname and banner motd and grades them against stored lab answers.
' On load, both values come from a configuration table whose name is in swvblestbl, with one
' column per device and the column matching deviceused chosen. Save and Close both set a
' global-config prompt, turn each valid field into a CLI command string in query_rec, and hand it
' to multicmdlevelcheck2. Close then checks the fields against the correct-answers rows for
' gintlabind and deviceused, marks the matches, and records lab success once every row for that
' device is marked.
Imports CiscoSwitchGUI.modswitchsim
Public Class frmdevproperties
    Private Sub butsave_Click(sender As Object, e As EventArgs) Handles butsave.Click
        'This is for both hostname and banner motd
        ifacetype = "nill" : prompt = "(config)#"

        ' An empty hostname box is skipped rather than rejected. A rejected hostname leaves before
        ' the banner is looked at, while a valid hostname is sent before the banner is validated.
        If txthostname.Text <> "" Then
            If validate_hostname(txthostname.Text) Then
                query_rec = "hostname " & txthostname.Text
                Call multicmdlevelcheck2()
            Else
                MsgBox("Enter the valid hostname,minimum 40 characters", MsgBoxStyle.OkOnly, "CYDEVEX")
                txthostname.Text = ""
                txthostname.Focus()
                Exit Sub
            End If
        End If

        If txtbanner.Text <> "" Then
            If validate_bannertext(txtbanner.Text) = False Then
                MsgBox("Enter valid banner text,maximum 255 characters allowed ", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtbanner.Text = ""
                txtbanner.Focus()
                Exit Sub
            Else
                Dim strtextbanner As String
                ' A banner whose first character appears again later is taken as already delimited
                ' and sent as typed; otherwise it is wrapped in # characters.
                Dim blncheck As Boolean = condfor_bannercommand(txtbanner.Text)
                If blncheck = False Then
                    strtextbanner = "#" & txtbanner.Text & "#"
                Else
                    strtextbanner = txtbanner.Text
                End If
                query_rec = "banner motd " & strtextbanner
                Call multicmdlevelcheck2()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the first character of the banner's first word occurs again in the rest of
    ''' the text, which makes that character the banner delimiter. "#Hi#" gives delimiter "#" and
    ''' rest "Hi#", where InStr finds 3, so True. "Hi all" gives "H" against "i all", which is 0, so
    ''' False.
    ''' </summary>
    Private Function condfor_bannercommand(cmndvalue As String) As Boolean
        Dim strw() As String
        Dim bannerkeyword As String = ""
        Dim strbannery As String = ""
        Dim strbannerz As String
        Dim intbanner As Integer
        Dim intlen As Integer = Len(cmndvalue)
        ' The "banner motd " prefix means the first word of the value is always at index 2.
        strw = Split("banner motd " & cmndvalue, " ")
        If UBound(strw) > 0 Then
            If UBound(strw) > 1 Then bannerkeyword = strw(2)
        End If
        strbannerz = Microsoft.VisualBasic.Left(bannerkeyword, 1)

        ' Joining the split pieces with single spaces restores the original spacing, because Split
        ' keeps an empty element for each extra space.
        For i = 3 To UBound(strw)
            bannerkeyword = bannerkeyword & " " & strw(i)
        Next
        If bannerkeyword <> "" Then
            strbannery = Microsoft.VisualBasic.Right(bannerkeyword, Len(bannerkeyword) - 1)
            intbanner = InStr(strbannery, strbannerz)
        End If
        condfor_bannercommand = False
        ' The trimmed text before the closing delimiter is worked out but not returned; only the
        ' Boolean is.
        If intbanner <> 0 Then
            strbannery = Microsoft.VisualBasic.Left(strbannery, intbanner - 1)
            strbannery = LTrim(strbannery)
            strbannery = RTrim(strbannery)
            condfor_bannercommand = True
        End If
    End Function
    ''' <summary>
    ''' Unlike Save, the banner here goes to multicmdlevelcheck2 exactly as typed, with no delimiter
    ''' check. An invalid field exits before grading, so the form stays open.
    ''' </summary>
    Private Sub butdevclose_Click(sender As Object, e As EventArgs) Handles butdevclose.Click
        'This is for both hostname and banner motd
        ifacetype = "nill" : prompt = "(config)#"

        If txthostname.Text <> "" Then
            If validate_hostname(txthostname.Text) Then
                query_rec = "hostname " & txthostname.Text
                Call multicmdlevelcheck2()
            Else
                MsgBox("Enter the valid hostname,minimum 40 characters", MsgBoxStyle.OkOnly, "CYDEVEX")
                txthostname.Text = ""
                txthostname.Focus()
                Exit Sub
            End If
        End If

        If txtbanner.Text <> "" Then
            If validate_bannertext(txtbanner.Text) = False Then
                MsgBox("Enter valid banner text", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtbanner.Text = ""
                txtbanner.Focus()
                Exit Sub
            Else
                query_rec = "banner motd " & txtbanner.Text
                Call multicmdlevelcheck2()
            End If
        End If
        ' Grading runs only after both commands have been issued, and the form closes afterwards.
        Call checkfor_useranswers()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each correct-answer row names in its sixth column which field it checks. Its fourth column
    ''' holds the expected value, compared case-insensitively with the box's text.
    ''' </summary>
    Private Sub checkfor_useranswers()
        Dim strdev, strcmnd, strpar1, strans As String
        Dim strchk As String = ""
        ' Reset here so that a True value afterwards means this call was the one that first
        ' recorded success.
        gblnlabsuccess = False
        Dim cmd As New OleDb.OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        While (dr.Read())
            strdev = CStr(dr(1))
            strcmnd = CStr(dr(2))
            strpar1 = CStr(dr(3))
            strans = CStr(dr(5))
            If strdev = deviceused Then
                If strans = "hostname" Then
                    strchk = txthostname.Text
                ElseIf strans = "banner" Then
                    strchk = txtbanner.Text
                End If
                If UCase(strchk) = UCase(strpar1) Then
                    ' Marks the rows whose corans equals the expected value. The full count is
                    ' checked after every match, so success is recorded as soon as the last row is
                    ' marked.
                    Dim cmd1 As New OleDb.OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@labind", gintlabind)
                    cmd1.Parameters.AddWithValue("@devname", deviceused)
                    cmd1.Parameters.AddWithValue("@corans", strpar1)
                    cmd1.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        Call update_labanswerstable()
                    End If
                End If
            End If
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' True when the number of marked rows for this lab and device equals the total number of rows.
    ''' For example, 2 rows with 2 marked gives True, and 2 rows with 1 marked gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As New OleDb.OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        dr.Read()
        Dim intydbans = CInt(dr(0))
        dr.Close()
        Dim cmd1 As New OleDb.OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd1.Parameters.AddWithValue("@labind", gintlabind)
        cmd1.Parameters.AddWithValue("@devname", deviceused)
        dr = cmd1.ExecuteReader()
        dr.Read()
        Dim intuseransres = CInt(dr(0))
        dr.Close()
        If intydbans = intuseransres Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Writes labsuccess only when it was not already set. When no row exists, blnlabsuccess stays
    ''' False, so the global flag is still raised and the update touches no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim blnlabsuccess As Boolean
        Dim cmd As New OleDb.OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            blnlabsuccess = CBool(dr(0))
        End If
        dr.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            cmd = New OleDb.OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            cmd.Parameters.AddWithValue("@devname", deviceused)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Accepts only ASCII digits and letters, up to 40 characters. "SW1" passes, while "SW-1" stops
    ''' at the '-' (45). An empty string never enters the loop, so it returns False.
    ''' </summary>
    Private Function validate_hostname(strhostname As String) As Boolean
        validate_hostname = False
        Dim xascii As Integer
        Dim xblnstatus As Boolean
        Dim xintlength As Integer = Len(strhostname)
        Dim xintcnt As Integer
        Dim xstr As String = strhostname
        Dim xstrh As String
        For xintcnt = 1 To Len(strhostname)
            ' Each pass tests the leading character and then drops it from xstr, so xstr shrinks
            ' by one character per iteration.
            xstrh = Microsoft.VisualBasic.Left(xstr, 1)
            xascii = Asc(xstrh)
            If (xascii >= 48 And xascii <= 57) Or (xascii >= 65 And xascii <= 90) Or (xascii >= 97 And xascii <= 122) Then
                xblnstatus = True
            Else
                xblnstatus = False
                Exit For
            End If
            xstr = Microsoft.VisualBasic.Right(xstr, Len(xstr) - 1)
        Next
        If xintlength <= 40 And xblnstatus = True Then
            validate_hostname = True
        End If
    End Function
    ''' <summary>
    ''' Only the length is checked, so any text of 0 to 255 characters passes.
    ''' </summary>
    Private Function validate_bannertext(strbanner As String) As Boolean
        validate_bannertext = False
        Dim xintlength As Integer = Len(strbanner)
        If xintlength <= 255 Then
            validate_bannertext = True
        End If
    End Function

    Private Sub butdevcancel_Click(sender As Object, e As EventArgs) Handles butdevcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close the user starts clears blnbutendis; closes for other reasons leave it as it is.
    ''' </summary>
    Private Sub frmdevproperties_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub frmdevproperties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strbanner As String = ""
        'Fetch device hostname from db
        txthostname.Text = fetch_devicehostname()
        'fetch banner name from db
        strbanner = fetch_bannername()
        ' "Unassigned" is treated as no banner, so the box stays empty.
        If strbanner <> "" And strbanner <> "Unassigned" Then
            txtbanner.Text = strbanner
        End If
    End Sub
    ''' <summary>
    ''' Only the first row with Config_Variable 'banner' is read. The column whose name equals
    ''' deviceused, ignoring case, supplies the value, and "" is returned when no column matches.
    ''' </summary>
    Private Function fetch_bannername() As String
        Dim dbdatat As New DataTable
        Dim dba As OleDb.OleDbDataAdapter
        Dim strbanner As String = ""
        dba = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", con)
        dba.Fill(dbdatat)
        For Each row As DataRow In dbdatat.Rows
            For Each col As DataColumn In dbdatat.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    strbanner = CStr(row(col))
                    Exit For
                End If
            Next col
            ' Leaving after the first row means any later rows with the same Config_Variable are
            ' ignored.
            Exit For
        Next row
        dbdatat.Rows.Clear()
        Return strbanner
    End Function
    ''' <summary>
    ''' Reads the hostname the same way as fetch_bannername: first row only, device column matched
    ''' ignoring case, "" when not found.
    ''' </summary>
    Private Function fetch_devicehostname() As String
        Dim dbdatat As New DataTable
        Dim dba As OleDb.OleDbDataAdapter
        Dim strhostname As String = ""
        dba = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", con)
        dba.Fill(dbdatat)
        For Each row As DataRow In dbdatat.Rows
            For Each col As DataColumn In dbdatat.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    strhostname = CStr(row(col))
                    Exit For
                End If
            Next col
            Exit For
        Next row
        dbdatat.Rows.Clear()
        Return strhostname
    End Function
End Class
