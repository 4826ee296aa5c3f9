Imports System.Data.OleDb
'Purpose             :   Lists the interfaces of the selected device and opens the feature edit dialog for one.

Public Class frminterfacesandconnections

    Private Sub frminterfacesandconnections_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fetch_interfacelist()
    End Sub

    ' Interface name, address and mask of every interface of deviceused.
    Private Sub fetch_interfacelist()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        dginterfaces.Rows.Clear()
        ' Picks the interface rows whose ref equals the dev_no of any device named deviceused; a
        ' Nothing deviceused is bound as an empty name rather than null.
        cmd = New OleDbCommand("select * from " & swiptbl & " where ref in (select dev_no from " & swdevtbl & " where dev_name = ?)", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader
        While dr.Read
            ' The column order matters: butedit_Click reads cell 0 as the interface name, cell 1
            ' as the address and cell 2 as the mask.
            dginterfaces.Rows.Add(dr("int_name"), dr("ip"), dr("mask"))
        End While
        dr.Close()
    End Sub

    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        ' Editing needs one selected row; with none, it warns and stops before any global changes.
        If dginterfaces.SelectedRows.Count = 0 Then
            MsgBox("Please select an interface", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        Dim row As DataGridViewRow = dginterfaces.SelectedRows(0)
        ' The selected interface name goes into both interface_type and interfacetype_wizard.
        interface_type = row.Cells(0).Value
        interfacetype_wizard = row.Cells(0).Value
        ' While blnbutendis is True this form stays open and its buttons stay disabled.
        blnbutendis = True
        butedit.Enabled = False
        butclose.Enabled = False
        Dim frmedit As New frminterfacefeatureedit(row.Cells(1).Value, row.Cells(2).Value)
        frmedit.Show()
    End Sub

    ''' <summary>
    ''' Re-enables the buttons on each activation, but only once blnbutendis has been set back to
    ''' False.
    ''' </summary>
    Private Sub frminterfacesandconnections_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If blnbutendis = False Then
            butedit.Enabled = True
            butclose.Enabled = True
        End If
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub frminterfacesandconnections_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is checked: it is cancelled while the edit form's flag is set, and
        ' otherwise clears blnisfrunning.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If blnbutendis = False Then
                    blnisfrunning = False
                Else
                    e.Cancel = True
                End If
        End Select
    End Sub
End Class
