Imports System.Data.OleDb
Public Class frmvlanconfiguration

    ''' <summary>
    ''' When dev_used_ind is 2 the handler only shows a message and returns; for any other value it
    ''' does nothing further, so checkvlanexists and add_vlandetailsto_grid are not reached from
    ''' here.
    ''' </summary>
    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        If dev_used_ind = 2 Then
            MsgBox("This feature is not available in demo version", , "Vlan Configuration")
            Return
        End If
    End Sub
    ''' <summary>
    ''' Returns True if any grid row's first cell equals the typed VLAN number compared as integers,
    ''' else False. Val turns an empty or non-numeric box into 0, which only matches a row holding
    ''' 0.
    ''' </summary>
    Private Function checkvlanexists() As Boolean
        Dim inti, i, count As Integer
        inti = Val(txtvlannumber.Text)
        checkvlanexists = False
        For i = 0 To (dgvlandet.Rows.Count - 1) Step 1
            ' Cell values are stored as strings by fetch_vlandetails and add_vlandetailsto_grid,
            ' so this assignment relies on implicit string-to-Integer conversion.
            count = dgvlandet.Rows(i).Cells(0).Value
            If count = inti Then
                checkvlanexists = True
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Appends one VLAN row to the grid only; nothing is written to the database here.
    ''' </summary>
    Private Sub add_vlandetailsto_grid()
        Dim vlanname As String
        Dim vlannum As String
        Dim templen, temp As Integer
        temp = 0

        ' Both conditions must hold: the stored vtp_mode must not be "client", and the combo box
        ' text must be exactly "server".
        If vtpmode_check() And VtpModeComboBox.Text = "server" Then
            ' With no name given, a default is built by left-padding the number with zeros to four
            ' digits, e.g. "10" has length 2, the loop runs for 2 and 3, giving "0010" and then
            ' "VLAN0010"; "1005" runs zero times and gives "VLAN1005".
            If txtvlanname.Text = "" Then
                vlannum = txtvlannumber.Text
                vlanname = vlannum
                templen = Len(vlanname)
                For temp = templen To 3 Step 1
                    vlanname = "0" + vlanname
                Next
                vlanname = "VLAN" + vlanname
            Else
                vlannum = txtvlannumber.Text
                vlanname = txtvlanname.Text
            End If
            ' The row count taken before Add is the index the new row receives.
            temp = dgvlandet.Rows.Count
            dgvlandet.Rows.Add()
            dgvlandet.Rows(temp).Cells(0).Value = vlannum
            dgvlandet.Rows(temp).Cells(1).Value = vlanname
        Else
            MsgBox("switch should be either in server or transparent mode to configure vlan", vbOKOnly, "CYDEVEX")
        End If
    End Sub
    ''' <summary>
    ''' Loads this device's VLANs, expecting vlan_info column 0 to be the number and column 1 the
    ''' name. introw starts at 0, so the grid must be empty first, which the Load handler ensures.
    ''' </summary>
    Private Sub fetch_vlandetails()
        ' If no device row matches, devid is 0 and the query selects rows with ref_dev = 0.
        Dim devid As Integer = functoret_devindex()
        Dim cmd As OleDbCommand = New OleDbCommand("select * from vlan_info where ref_dev=" & devid, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim introw, intvlannum As Integer
        Dim strvlanname As String
        While dr.Read()
            dgvlandet.Rows.Add()
            intvlannum = CInt(dr(0))
            strvlanname = CStr(dr(1))
            dgvlandet.Rows(introw).Cells(0).Value = CStr(intvlannum)
            dgvlandet.Rows(introw).Cells(1).Value = strvlanname
            introw = introw + 1
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' The variables table holds one row per Config_Variable and one column per device; each of the
    ''' three queries reads the cell in the column whose name equals deviceused.
    ''' </summary>
    Private Sub fetch_vtpdetails()
        Dim adp As OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim rw As DataRow
        Dim col As DataColumn
        Dim cellval As String = ""
        Dim vtpmodeval As String = ""
        Dim vtpdomainval As String = ""
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_pass' ", con)
        adp.Fill(dtbl)
        For Each rw In dtbl.Rows
            For Each col In dtbl.Columns
                If StrComp(col.ColumnName, deviceused) = 0 Then
                    cellval = CStr(rw(col))
                    Exit For
                End If
            Next

        Next
        If cellval <> "NA" Then
            txtpassword.Text = cellval
        End If
        ' Only rows are cleared, so the reused DataTable keeps its columns for the next Fill.
        dtbl.Rows.Clear()
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", con)
        adp.Fill(dtbl)
        For Each rw In dtbl.Rows
            For Each col In dtbl.Columns
                If StrComp(col.ColumnName, deviceused) = 0 Then
                    vtpmodeval = CStr(rw(col))
                    Exit For
                End If
            Next

        Next

        VtpModeComboBox.Text = vtpmodeval
        dtbl.Rows.Clear()
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_domain' ", con)
        adp.Fill(dtbl)
        For Each rw In dtbl.Rows
            For Each col In dtbl.Columns
                If StrComp(col.ColumnName, deviceused) = 0 Then
                    vtpdomainval = CStr(rw(col))
                    Exit For
                End If
            Next
            ' Only the first returned vtp_domain row is examined.
            Exit For
        Next
        If vtpdomainval <> "NA" Then
            txtdomainname.Text = vtpdomainval
        End If
    End Sub

    ''' <summary>
    ''' Looks up the device row by name with a positional OleDb parameter and returns its first
    ''' column, or 0 when no row matches. A Nothing deviceused is sent as an empty string.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim dret As Integer
        Dim devcmd As OleDbCommand = New OleDbCommand("SELECT * from " & swdevtbl & " where dev_name = ? ", con)
        devcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim devdata As OleDbDataReader = devcmd.ExecuteReader()
        If devdata.HasRows Then
            devdata.Read()
            dret = devdata(0)
        End If
        devdata.Close()
        Return dret
    End Function

    ''' <summary>
    ''' True only when the text is at most 40 characters and every character is an ASCII digit or
    ''' letter. An empty string never sets flag, so it returns False; "vlan_10" fails at '_' (code
    ''' 95).
    ''' </summary>
    Private Function condtocheck_vlanname(ByVal cmdval As String) As Boolean
        Dim i, tempint As Integer
        Dim flag As Boolean
        Dim templen As Integer
        templen = Len(cmdval)
        Dim tempval As String
        tempval = cmdval
        Dim temp As String
        For i = 1 To Len(cmdval) Step 1
            temp = Strings.Left(tempval, 1)
            tempint = Asc(temp)
            If (tempint >= 48 And tempint <= 57) Or (tempint >= 65 And tempint <= 90) Or (tempint >= 97 And tempint <= 122) Then
                flag = True
            Else
                flag = False
                Exit For
            End If
            ' Drops the first character so the next pass inspects the following one.
            tempval = Strings.Right(tempval, Len(tempval) - 1)
        Next
        condtocheck_vlanname = False
        If templen <= 40 And flag = True Then
            condtocheck_vlanname = True
        Else
            condtocheck_vlanname = False
        End If
    End Function
    Private Function condfor_vlannumber() As Boolean
        ' Accepts 1 through 1005; an empty box gives Val 0 and "1006" exceeds the bound, both
        ' returning False.
        If Val(txtvlannumber.Text) >= 1 And Val(txtvlannumber.Text) <= 1005 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub txtvlannumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtvlannumber.KeyPress
        ' Lets only digits and control keys such as Backspace through; pasted text is not filtered
        ' here.
        If Not [Char].IsDigit(e.KeyChar) And Not [Char].IsControl(e.KeyChar) Then
            e.Handled = True
        Else
        End If
    End Sub

    Private Sub frmvlanconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' blnisfrunning is reset only for UserClosing; other close reasons leave it unchanged.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select

    End Sub

    ''' <summary>
    ''' Grid is cleared before fetch_vlandetails because that method writes rows by index starting
    ''' at 0.
    ''' </summary>
    Private Sub frmvlanconfiguration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dgvlandet.Rows.Clear()
        fetch_vlandetails()
        fetch_vtpdetails()
    End Sub

    Private Sub butdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdelete.Click
        Dim i As Integer
        Dim intindex As Integer
        Dim currrow As Integer
        Dim intvlannum As Integer
        ' Deletion runs only when dev_used_ind is 2; otherwise the click does nothing.
        If dev_used_ind = 2 Then
            If dgvlandet.Rows.Count > 0 Then
                intindex = -1
                If dgvlandet.Rows.Count = 0 Then
                    MsgBox("No rows to delete")
                    Exit Sub
                End If
                ' Takes the first selected row, removes it from the database and then from the
                ' grid, and stops, so one VLAN is deleted per click.
                For i = 0 To dgvlandet.Rows.Count - 1 Step 1
                    If dgvlandet.Rows(i).Selected Then
                        currrow = dgvlandet.CurrentRow.Index
                        intindex = i
                        intvlannum = dgvlandet.Rows(i).Cells(0).Value
                        delete_vlandetails(intvlannum)
                        dgvlandet.Rows.RemoveAt(i)
                        Exit For
                    End If
                Next
                If intindex = -1 Then
                    MsgBox("Please select a row to delete")
                Else
                End If
            Else
                MsgBox("Vlan is not configured , or there is no rows to delete", , "CYDEVEX")
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Scans vlan_info for the number before issuing the delete, so no DELETE runs when the number
    ''' is absent. The delete matches on vlan_num alone and removes every row with that number.
    ''' </summary>
    Private Sub delete_vlandetails(ByVal intvlannum As Integer)
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT * from vlan_info  ", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim blnrec As Boolean
        blnrec = False
        While dr.Read()
            If (intvlannum = dr(0)) Then
                blnrec = True
                Exit While
            End If
        End While
        dr.Close()
        If blnrec = True Then
            ' "DELETE * from" is the Access/Jet form of the statement.
            cmd = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & intvlannum, con)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        If dev_used_ind = 2 Then
            MsgBox("This feature is not available in demo version", , "Vlan Configuration")
        End If
        ' The form closes whether or not the message was shown.
        Close()
    End Sub
    ''' <summary>
    ''' Returns True unless the deviceused column of the first vtp_mode row equals "client" ignoring
    ''' case. With no such row or column, the return value is left at its default False.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        Dim adp As OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim rw As DataRow
        Dim col As DataColumn
        Dim cellval As String
        adp = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", con)
        adp.Fill(dtbl)
        For Each rw In dtbl.Rows
            For Each col In dtbl.Columns
                cellval = col.ColumnName
                If StrComp(cellval, deviceused, vbTextCompare) = 0 Then
                    If StrComp(CStr(rw(col)), "client", vbTextCompare) = 0 Then
                        vtpmode_check = False
                    Else
                        vtpmode_check = True
                    End If
                    Exit For
                End If
            Next
            Exit For
        Next


    End Function

    Private Function condtocheck_domainname(ByVal cmdval As String) As Boolean
        Dim i, tempint As Integer
        Dim flag As Boolean
        Dim templen As Integer
        templen = Len(cmdval)
        Dim tempval As String
        tempval = cmdval
        Dim temp As String
        For i = 1 To Len(cmdval) Step 1
            temp = Strings.Left(tempval, 1)
            tempint = Asc(temp)
            If (tempint >= 48 And tempint <= 57) Or (tempint >= 65 And tempint <= 90) Or (tempint >= 97 And tempint <= 122) Then
                flag = True
            Else
                flag = False
                Exit For
            End If
            tempval = Strings.Right(tempval, Len(tempval) - 1)
        Next
        condtocheck_domainname = False
        If templen <= 40 And flag = True Then
            condtocheck_domainname = True
        Else
            condtocheck_domainname = False
        End If
    End Function

    ''' <summary>
    ''' Swallowing every keystroke keeps the mode limited to list selection.
    ''' </summary>
    Private Sub cbovtpmode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VtpModeComboBox.KeyPress
        e.Handled = True
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Close()
    End Sub

End Class
