' Shows the switch's dynamic-routing state in a one-row grid and passes the selected protocol to
' an edit form. The grid is built on Load and rebuilt on every Activated from the RIP networks
' stored for the current device. The device name in deviceused is resolved to its index, that
' index selects the protocol's ip/mask rows, and each pair is reduced to a network number. The
' field strprotsel and the shared flag blnbutendis tie the handlers together: opening the editor
' sets the flag and disables the buttons, and while the flag stays True, Activated leaves them
' disabled and a user close is cancelled.
Imports System.Data.OleDb
Public Class frmdynamicrouting
    ''' <summary>
    ''' Protocol name taken from the grid's first cell. Load sets it to RIP, and Activated rebuilds
    ''' the RIP row only while it still equals RIP.
    ''' </summary>
    Dim strprotsel As String = ""

    'Edit the particular selected dynamic routing protocol-rip or ospf or eigrp
    Private Sub buteditdynamic_Click(sender As System.Object, e As System.EventArgs) Handles buteditdynamic.Click
        Dim cnt1 As Integer
        Dim indsel As Integer
        Dim varstring() As String
        If dgdynamicrouting.Rows.Count = 0 Then
            MsgBox("Interface lis not found", , "CYDEVEX")
            Exit Sub
        End If
        indsel = -1
        ' Takes the first selected row from the top, so any later selected rows are ignored.
        For cnt1 = 0 To dgdynamicrouting.Rows.Count - 1
            If dgdynamicrouting.Rows(cnt1).Selected = True Then
                indsel = cnt1
                Exit For
            End If
        Next
        If indsel = -1 Then
            MsgBox("Please select a row for edit routing", , "CYDEVEX")
            Exit Sub
        End If
        strprotsel = ""
        strprotsel = dgdynamicrouting.Rows(indsel).Cells.Item(0).Value
        ' The enabled cell holds several vbCrLf-separated labels, and only its first line is the
        ' protocol name: "RIP" & vbCrLf & "RIP Version"... yields "RIP". A single-line cell, such
        ' as the disabled "RIP", is kept as it is.
        varstring = Split(strprotsel, vbCrLf)
        If UBound(varstring) > 0 Then
            strprotsel = varstring(0)
            strprotsel = Trim(strprotsel)
        End If
        ' Set before the editor opens, so that Activated keeps both buttons off and FormClosing
        ' refuses a user close until the flag is cleared again.
        blnbutendis = True
        buteditdynamic.Enabled = False
        butclose.Enabled = False
        Dim objfrmedtdynamic As New frmeditdynamicrouting(strprotsel)
        ' Show is non-modal, so this handler returns at once and the grid is refreshed later, in
        ' Activated, when focus comes back.
        objfrmedtdynamic.Show()
    End Sub

    Private Sub frmdynamicrouting_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Dim strriprt As String
        ' The buttons are re-enabled only once blnbutendis has been cleared.
        If blnbutendis = False Then
            buteditdynamic.Enabled = True
            butclose.Enabled = True
        End If

        'Refresh the data if changed
        If strprotsel = "RIP" Then
            ' An empty list means no RIP networks are stored for the device, and that case is
            ' shown as Disabled.
            strriprt = fetch_ripprotocolsdet()
            If strriprt <> "" Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP" & vbCrLf & "RIP Version" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                ' The left column's labels line up with the right column's values line by line,
                ' and the network part may span several lines.
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & strriprt & vbCrLf & "None"
                ' Restores the template height once the multi-line content has been set.
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
            End If
        Else
            dgdynamicrouting.Rows.Clear()
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
            dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
        End If
    End Sub
    'Function for fetching rip protocol configuration-networks
    Private Function fetch_ripprotocolsdet() As String
        Dim stripprotdet As String = ""
        Dim cmdnwlst As OleDbCommand
        Dim rdnwlst As OleDbDataReader
        Dim dvindex As Integer
        dvindex = functoret_devindex()
        Dim stripnetaddr As String
        Dim stripnetaddr1 As String = ""
        ' Selects this device's rows marked with protocol 'r'. Columns 3 and 4 are read as address
        ' and mask.
        cmdnwlst = New OleDbCommand("select * from " & swiptbl & " where ref=" & dvindex & " and nw_protocol='r'", Connection)
        rdnwlst = cmdnwlst.ExecuteReader
        While rdnwlst.Read
            stripnetaddr = functoret_netnum(rdnwlst.Item(3), rdnwlst.Item(4))
            If stripnetaddr <> stripnetaddr1 And InStr(vbCrLf & stripprotdet, vbCrLf & stripnetaddr & vbCrLf) = 0 Then
                stripprotdet = stripprotdet & stripnetaddr & vbCrLf
            End If
            stripnetaddr1 = stripnetaddr
        End While
        rdnwlst.Close()
        ' Each network is followed by vbCrLf, so a non-empty result ends with a line break.
        Return (stripprotdet)
    End Function

    'function to return net number from address and mask
    Private Function functoret_netnum(ByVal stripadd As String, ByVal strmaskadd As String) As String
        Dim netaddr As String = ""
        Dim ipaddr() As String
        Dim subnetmaskaddr() As String
        Dim ip1(3) As String
        ipaddr = Split(stripadd, ".")
        subnetmaskaddr = Split(strmaskadd, ".")
        ' Only a four-part address is converted; anything else returns an empty string.
        If UBound(ipaddr) = 3 Then
            For cnt1 As Integer = 0 To UBound(ipaddr)
                ip1(cnt1) = CLng(ipaddr(cnt1)) And CLng(subnetmaskaddr(cnt1))
            Next
            netaddr = ip1(0) & "." & ip1(1) & "." & ip1(2) & "." & ip1(3)
        End If
        Return netaddr
    End Function

    'Function to get the index of switch from device used
    Private Function functoret_devindex() As Integer
        Dim swindex As Integer
        Dim cmdindex As OleDbCommand
        Dim rdindex As OleDbDataReader
        cmdindex = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        ' A Nothing device name is sent as an empty string.
        cmdindex.Parameters.AddWithValue("?", If(deviceused, ""))
        rdindex = cmdindex.ExecuteReader
        If rdindex.HasRows = True Then
            rdindex.Read()
            ' Takes the first column of the first matching row. With no match, the Integer default
            ' 0 is returned.
            swindex = rdindex.Item(0)
        End If
        rdindex.Close()
        Return swindex
    End Function

    'Function to create the network list for eigrp passive interface selection-combo
    Private Function fetch_networklist_foreigrp() As String
        Dim strnwlist As String = ""
        Dim cmdnwlst As OleDbCommand
        Dim rdnwlst As OleDbDataReader
        Dim dvindex As Integer
        dvindex = functoret_devindex()
        Dim stripnetaddr As String
        Dim stripnetaddr1 As String = ""
        cmdnwlst = New OleDbCommand("select ip,mask from " & EigrpIpTable & " where ref=" & dvindex & " and nw_protocol='e'", Connection)
        rdnwlst = cmdnwlst.ExecuteReader
        While rdnwlst.Read
            stripnetaddr = functoret_netnum(rdnwlst.Item(0), rdnwlst.Item(1))
            ' Only consecutive duplicates are dropped here, whereas the RIP list also searches
            ' everything collected so far.
            If stripnetaddr <> stripnetaddr1 Then
                strnwlist = strnwlist & stripnetaddr & vbCrLf
            End If
            stripnetaddr1 = stripnetaddr
        End While
        rdnwlst.Close()

        Return (strnwlist)
    End Function

    'Function to create the network list for ospf passive interface selection-combo
    Private Function fetch_networklist_forospf() As String
        Dim strnwlist As String = ""
        Dim cmdnwlst As OleDbCommand
        Dim rdnwlst As OleDbDataReader
        Dim dvindex As Integer
        dvindex = functoret_devindex()
        Dim stripnetaddr As String
        Dim stripnetaddr1 As String = ""
        cmdnwlst = New OleDbCommand("select ip,mask from " & osiptbl & " where ref=" & dvindex & " and nw_protocol='o'", Connection)
        rdnwlst = cmdnwlst.ExecuteReader
        While rdnwlst.Read
            stripnetaddr = functoret_netnum(rdnwlst.Item(0), rdnwlst.Item(1))
            ' Same consecutive-only duplicate check as the EIGRP list, applied to rows marked 'o'.
            If stripnetaddr <> stripnetaddr1 Then
                strnwlist = strnwlist & stripnetaddr & vbCrLf
            End If
            stripnetaddr1 = stripnetaddr
        End While
        rdnwlst.Close()

        Return (strnwlist)
    End Function

    'Function to create a network list for bgp-presently not needed
    Private Function fetch_networklist_forbgp() As String

    End Function
    'Handle the form close event here
    Private Sub frmdynamicrouting_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel1 As Boolean = e.Cancel
        Dim reason As CloseReason = e.CloseReason
        Select Case reason
            Case CloseReason.UserClosing
                ' With the editor closed, the form may close and blnisfrunning is cleared.
                ' Otherwise the close is cancelled. Other close reasons pass through untouched.
                If blnbutendis = False Then
                    blnisfrunning = False
                    cancel1 = False
                Else
                    cancel1 = True
                    e.Cancel = cancel1
                End If
            Case Else
        End Select
    End Sub

    Private Sub frmdynamicrouting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim strriprt As String
        ' Load forces RIP, so the first build shows the RIP state whatever was selected before.
        strprotsel = "RIP"
        'Refresh the data if changed
        If strprotsel = "RIP" Then
            strriprt = fetch_ripprotocolsdet()
            If strriprt <> "" Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP" & vbCrLf & "RIP Version" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & strriprt & vbCrLf & "None"
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
            End If
        Else
            dgdynamicrouting.Rows.Clear()
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
            dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
        End If
    End Sub

    Private Sub butclose_Click(sender As System.Object, e As System.EventArgs) Handles butclose.Click
        ' Passes through the FormClosing handler. The button is disabled while the editor is open.
        Me.Close()
    End Sub

End Class
