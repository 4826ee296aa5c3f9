' Shows and edits the dynamic routing setup (RIP, OSPF or EIGRP) of the device named by the shared
' deviceused value, using the protocol string given to the constructor. Load fills an interface
' grid and a network list from OleDb tables through the shared connection, and each Activated
' event re-reads the list and picks the matching tab. Adding a network opens frmaddnetwork without
' blocking and sets the shared gblnaddnetclose flag. That flag keeps this form's buttons disabled
' and stops the user from closing it until the flag is False again.
Imports System.Data.OleDb

Public Class frmeditdynamicrouting
    Dim strprotsel As String
    ''' <summary>
    ''' intversno carries the chosen RIP version (0 default, 1 or 2) into frmaddnetwork.
    ''' </summary>
    Dim intversno, intprocid, intausysno As Integer

    Public Sub New(ByVal strprot As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strprotsel = strprot
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If no radio button is checked, intversno keeps its earlier value, which is 0 on first use.
    ''' </summary>
    Private Sub butripadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butripadd.Click
        If rdoripdefault.Checked = True Then
            intversno = 0
        ElseIf rdoripvers1.Checked = True Then
            intversno = 1
        ElseIf rdoripvers2.Checked = True Then
            intversno = 2
        End If
        gblnaddnetclose = True
        butripadd.Enabled = False
        butripdelete.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        ' Show is modeless, so this handler returns at once while the buttons stay disabled.
        Dim objaddnetwork As New frmaddnetwork(strprotsel, intversno)
        objaddnetwork.Show()
    End Sub


    ''' <summary>
    ''' Runs each time the form regains focus, for example after frmaddnetwork closes. The buttons
    ''' come back only once gblnaddnetclose has been reset to False.
    ''' </summary>
    Private Sub frmeditdynamicrouting_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim strtmpprot As String
        ' Cleared first because fetch_networklist_forrip appends lines and checks for duplicates
        ' against the existing text.
        txtripnetwork.Text = ""

        If gblnaddnetclose = False Then
            butripadd.Enabled = True
            butripdelete.Enabled = True
            butok.Enabled = True
            butcancel.Enabled = True
        End If
        If strprotsel = "RIP" Then
            chkenrip.Checked = True
            strtmpprot = "r"
            fetch_networklist_forrip(strtmpprot)
            TabControl1.SelectedTab = TabControl1.TabPages.Item(0)
            Exit Sub
        ElseIf strprotsel = "OSPF" Then
            strtmpprot = "o"
            TabControl1.SelectedTab = TabControl1.TabPages.Item(1)
            fetch_networklist_forospf()
        ElseIf strprotsel = "EIGRP" Then
            TabControl1.SelectedTab = TabControl1.TabPages.Item(2)
            strtmpprot = "e"
            fetch_networklist_foreigrp()
        End If
    End Sub

    ''' <summary>
    ''' Only closes started by the user are vetoed while an add is pending; any other close reason
    ''' passes. The local Cancel is a copy, so only the assignment to e.Cancel has an effect.
    ''' </summary>
    Private Sub frmeditdynamicrouting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim Cancel As Boolean = e.Cancel
        Dim reason As System.Windows.Forms.CloseReason = e.CloseReason
        If reason = CloseReason.UserClosing Then
            If gblnaddnetclose = False Then
                blnbutendis = False
                Cancel = False
            Else
                Cancel = True
                e.Cancel = Cancel
            End If
        End If
    End Sub

    Private Sub frmeditdynamicrouting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strtmpprot As String
        ' Reset here because Load runs before the first Activated, so the buttons start enabled.
        gblnaddnetclose = False
        fetch_interfacelist()
        txtripnetwork.Text = ""
        If strprotsel = "RIP" Then
            chkenrip.Checked = True
            strtmpprot = "r"
            fetch_networklist_forrip(strtmpprot)
        ElseIf strprotsel = "EIGRP" Then
            strtmpprot = "e"
            fetch_networklist_foreigrp()
        ElseIf strprotsel = "OSPF" Then
            strtmpprot = "o"
            fetch_networklist_forospf()
        End If
        enabledisabletabs()
        Exit Sub
    End Sub
    Private Sub enabledisabletabs()
        If strprotsel = "RIP" Then
            TabPage1.Enabled = True

        ElseIf strprotsel = "OSPF" Then
            TabPage1.Enabled = False

        ElseIf strprotsel = "EIGRP" Then
            TabPage1.Enabled = False

        End If
    End Sub
    ''' <summary>
    ''' rowno follows the row just appended, which depends on the grid being empty after Clear.
    ''' Column index 2 of each matching swiptbl row is the interface name, passed through
    ''' functocheck_waninterfaces before display.
    ''' </summary>
    Private Sub fetch_interfacelist()
        Dim cmd As OleDbCommand
        Dim dbRead As OleDbDataReader
        Dim intname As String
        Dim intsrno, rowno As Integer
        intsrno = functoret_devindex()
        rowno = 0
        intname = ""
        dgripinterfacelist.Rows.Clear()
        cmd = New OleDbCommand("select * from " & swiptbl & " where ref=" & intsrno, con)
        dbRead = cmd.ExecuteReader
        Do While dbRead.Read()
            dgripinterfacelist.Rows.Add()
            intname = dbRead.Item(2)
            intname = functocheck_waninterfaces(intname)
            dgripinterfacelist.Rows.Item(rowno).Cells(0).Value = intname
            rowno = rowno + 1
        Loop
        dbRead.Close()
    End Sub
    ''' <summary>
    ''' Lists only rows tagged nw_protocol 'r' for this device and sets the version radio button
    ''' from the shared versno. A versno of 1 checks nothing here.
    ''' </summary>
    Private Sub fetch_networklist_forrip(ByVal strtmpprot As String)
        Dim strnwno, strtmpnwno, stripadd, strmaskadd As String
        strtmpnwno = ""
        Dim intsrno As Integer
        intsrno = functoret_devindex()
        If versno = 0 Then
            rdoripdefault.Checked = True
        ElseIf versno = 2 Then
            rdoripvers2.Checked = True
        End If
        Dim cmd As OleDbCommand
        Dim dbRead As OleDbDataReader
        cmd = New OleDbCommand("select ip,mask from " & swiptbl & " where ref=" & intsrno & " and nw_protocol='r'", con)
        dbRead = cmd.ExecuteReader
        Do While dbRead.Read()
            stripadd = dbRead.Item(0)
            strmaskadd = dbRead.Item(1)
            strnwno = functoret_netnum(stripadd, strmaskadd)
            If strnwno <> strtmpnwno And InStr(vbCrLf & txtripnetwork.Text, vbCrLf & strnwno & vbCrLf) = 0 Then
                txtripnetwork.Text = txtripnetwork.Text & strnwno & Chr(13) & Chr(10)
            End If
            strtmpnwno = strnwno
        Loop
        dbRead.Close()

        Exit Sub

    End Sub
    Private Sub fetch_networklist_foreigrp()


    End Sub
    ''' <summary>
    ''' Returns the second column of the first eigrp_asnum row for the device, or 0 when there is
    ''' none.
    ''' </summary>
    Private Function fetch_easnum(ByVal devid As Integer) As Integer
        Dim cmd As OleDbCommand
        Dim dbRead As OleDbDataReader
        Dim intasnum As Integer
        cmd = New OleDbCommand("select * from eigrp_asnum where dev_no=" & devid, con)
        dbRead = cmd.ExecuteReader
        If dbRead.HasRows = True Then
            dbRead.Read()
            intasnum = dbRead.Item(1)
        End If
        dbRead.Close()
        Return intasnum
    End Function
    Private Sub fetch_networklist_forospf()

    End Sub

    Private Function functoret_netnum(ByVal stripadd As String, ByVal strmaskadd As String) As String
        ' extract each memeber - ip and mask and save via an array
        Dim strslash As String = ""
        Dim arripadd() As String
        Dim maskadd() As String
        Dim archkoctetip(3) As String
        Dim i As Integer
        arripadd = Split(stripadd, ".")
        maskadd = Split(strmaskadd, ".")
        ' perform bitwise & operation

        If UBound(arripadd) = 3 Then
            For i = 0 To UBound(arripadd)
                ' With string operands, VB converts each octet to a number before the bitwise And,
                ' then stores the result back as text.
                archkoctetip(i) = arripadd(i) And maskadd(i)
            Next

            strslash = archkoctetip(0) & "." & archkoctetip(1) & "." & archkoctetip(2) & "." & archkoctetip(3)
        End If
        Return strslash
    End Function

    ''' <summary>
    ''' Looks up the device row by name with a parameter and returns its first column. It returns 0
    ''' when no row matches.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim intdevno As Integer
        Dim cmd As OleDbCommand
        Dim dbRead As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " & swdevtbl & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        dbRead = cmd.ExecuteReader
        If dbRead.HasRows = True Then

            dbRead.Read()
            intdevno = dbRead.Item(0)

        End If
        dbRead.Close()
        Return intdevno
    End Function

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Me.Close()
    End Sub

    Private Sub butripdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butripdelete.Click
        If txtripnetwork.Text <> "" Then
            Dim res As Integer
            res = MessageBox.Show("Do you want to delete the network list?", "Cisco CP", MessageBoxButtons.YesNo)
            ' 6 is the value of DialogResult.Yes.
            If res = 6 Then
                ' The shared prompt and query_rec are set before multicmdlevelcheck2 is called, so
                ' that call sees "no router rip" at config level.
                prompt = "(config)#"
                query_rec = "no router rip"
                multicmdlevelcheck2()
                txtripnetwork.Text = ""
            Else
                Return
            End If
        Else
            MsgBox("Network doesn't exist", , "CYDEVEX")
        End If
    End Sub

    Private Sub buteigrpadd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        gblnaddnetclose = True
        butripadd.Enabled = False
        butripdelete.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        ' Passes intausysno where the RIP handler passes a version number.
        Dim objaddnetwork As New frmaddnetwork(strprotsel, intausysno)
        objaddnetwork.Show()
    End Sub

    Private Sub butospfadd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub butospfdelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtripnetwork.Text <> "" Then
            Dim res As Integer
            res = MessageBox.Show("Do you want to delete the network list?", "Cisco CP", MessageBoxButtons.YesNo)
            If res = 6 Then
                prompt = "(config)#"
                ' Targets OSPF process 1. Unlike the RIP delete, the network text is left in
                ' place.
                query_rec = "no router ospf 1"
                multicmdlevelcheck2()
            Else
                Return
            End If
        Else
            MsgBox("Network doesn't exist", , "CYDEVEX")
        End If
    End Sub

    Private Sub buteigrpdelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Function checkautonomous_number() As Boolean

    End Function
End Class
