Imports System.Data.OleDb
Imports System.IO
''' <summary>
''' Lab manual of the two GUI simulators: lists the rows of Lab_DemoGUIExercises of both
''' databases, coloured as in frmlabs (completed, attempted, not attempted; bookmarked in bold),
''' and loads the selected lab into its GUI simulator through the entry class's loadthelab.
''' </summary>
Public Class frmguilabs
    Private Sub frmguilabs_Load(sender As Object, e As EventArgs) Handles Me.Load
        proctoadd_labnames("Lab Exercises using Cisco switches", "switch_simulator_db.mdb")
        proctoadd_labnames("Lab Exercises using Juniper switches", "junos_switchsim.mdb")
        trguilabs.ExpandAll()
    End Sub

    ''' <summary>
    ''' Recolours the labs when the form gets focus back, so results a simulator wrote meanwhile
    ''' show.
    ''' </summary>
    Private Sub frmguilabs_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        For Each rnode As TreeNode In trguilabs.Nodes
            For Each cnode As TreeNode In rnode.Nodes
                procto_changeforecolor_ofnode(cnode)
            Next
        Next
    End Sub

    Private Sub frmguilabs_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        blnisfrunning = False
    End Sub

    Private Function functoret_connection(ByVal strdbname As String) As OleDbConnection
        Dim conn As New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\" & strdbname & ";Persist Security Info=True;Jet OLEDB:Database Password=<database-password>")
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' One root per database, its file name in Name; each lab node keeps its labind in Tag and
    ''' its labfile in Name.
    ''' </summary>
    Private Sub proctoadd_labnames(ByVal strrootname As String, ByVal strdbname As String)
        Dim rnode As New TreeNode(strrootname)
        rnode.Name = strdbname
        Dim conn As OleDbConnection = functoret_connection(strdbname)
        Dim sdr As OleDbDataReader = New OleDbCommand("select * from Lab_DemoGUIExercises", conn).ExecuteReader
        While sdr.Read()
            Dim cnode As TreeNode = rnode.Nodes.Add(sdr(2), Trim(sdr(1)))
            cnode.Tag = sdr(0)
        End While
        sdr.Close()
        conn.Close()
        trguilabs.Nodes.Add(rnode)
        For Each cnode As TreeNode In rnode.Nodes
            procto_changeforecolor_ofnode(cnode)
        Next
    End Sub

    ''' <summary>
    ''' Columns by position as frmlabs reads them: 4 last_attempted, 5 lab_completed, 8 lab_bookmarked.
    ''' </summary>
    Private Sub procto_changeforecolor_ofnode(ByVal cnode As TreeNode)
        Dim conn As OleDbConnection = functoret_connection(cnode.Parent.Name)
        Dim cmd As New OleDbCommand("select * from Lab_DemoGUIExercises where labind=?", conn)
        cmd.Parameters.AddWithValue("@labind", cnode.Tag)
        Dim sdr As OleDbDataReader = cmd.ExecuteReader
        If sdr.Read() Then
            If CBool(sdr(4)) And CBool(sdr(5)) Then
                cnode.ForeColor = Color.LightGreen
                cnode.ToolTipText = "Lab has been completed"
            ElseIf CBool(sdr(4)) Then
                cnode.ForeColor = Color.Orange
                cnode.ToolTipText = "Lab attempted but not completed"
            Else
                cnode.ForeColor = Color.Black
                cnode.ToolTipText = "Lab not attempted"
            End If
            If CBool(sdr(8)) Then
                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                cnode.ToolTipText = "Lab bookmarked"
            Else
                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
        End If
        sdr.Close()
        conn.Close()
    End Sub

    Private Function check_fileexists(ByVal strmarker As String) As Boolean
        Return File.Exists(App_path() & "\labs\" & strmarker)
    End Function

    Private Sub procto_create_markerfile(ByVal strmarker As String)
        If Not File.Exists(App_path() & "\labs\" & strmarker) Then
            File.Create(App_path() & "\labs\" & strmarker).Close()
        End If
    End Sub

    ''' <summary>
    ''' As frmlabs' Load Lab: any other simulator's marker refuses the load; the simulator's window is
    ''' opened unless its marker shows it running, and the lab goes to it by its labfile path.
    ''' </summary>
    Private Sub butloadlab_Click(sender As Object, e As EventArgs) Handles butloadlab.Click
        Dim cnode As TreeNode = trguilabs.SelectedNode
        If cnode Is Nothing OrElse cnode.Parent Is Nothing Then Exit Sub
        lab_name = cnode.Text
        If cnode.Parent.Name = "switch_simulator_db.mdb" Then
            If check_fileexists("cisco_switchsim.txt") Or check_fileexists("juniper_switchsim.txt") Or check_fileexists("juniper_switchsimgui.txt") Then
                MsgBox("Close any other opened simulator window")
                Exit Sub
            End If
            Dim swsim As New CiscoSwitchGUI.clsciscoswitchgui
            swsim.getdatabase_path = App_path()
            If check_fileexists("cisco_switchsimgui.txt") = False Then
                procto_create_markerfile("cisco_switchsimgui.txt")
                swsim.callingmainform()
            End If
            swsim.loadthelab(cnode.Name, lab_name)
        Else
            If check_fileexists("cisco_switchsim.txt") Or check_fileexists("juniper_switchsim.txt") Or check_fileexists("cisco_switchsimgui.txt") Then
                MsgBox("Close any other opened simulator window")
                Exit Sub
            End If
            Dim swsim As New JuniperSwitchSimGUI.clsjuniperswitchgui
            swsim.getdatabase_path = App_path()
            If check_fileexists("juniper_switchsimgui.txt") = False Then
                procto_create_markerfile("juniper_switchsimgui.txt")
                swsim.callingmainform()
            End If
            swsim.loadthelab(cnode.Name, lab_name)
        End If
    End Sub
End Class
