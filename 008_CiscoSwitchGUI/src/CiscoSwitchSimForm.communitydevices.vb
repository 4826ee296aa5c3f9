Imports System.Data.OleDb
Imports System.IO

Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

    ' Hostnames of the devices in the loaded network, one per switchvariables device column.
    Private strcommunity() As String

    ''' <summary>
    ''' Table names and the first device of the network already loaded, with its prompt.
    ''' </summary>
    Private Sub fetch_defdetails()
        assigntblnameto_variable()
        fetchthedevusedandind()
    End Sub

    ''' <summary>
    ''' Reads the hostname of every device column of the HostName row.
    ''' </summary>
    Private Sub fetchdevice_detailsincommunity()
        Dim oleadaptob As OleDbCommand
        Dim oledbdataread As OleDbDataReader
        Dim i As Integer
        ReDim strcommunity(0)
        oleadaptob = New OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'HostName'", con)
        oledbdataread = oleadaptob.ExecuteReader
        If oledbdataread.Read() Then
            ReDim strcommunity(oledbdataread.FieldCount - 1)
            For i = 1 To oledbdataread.FieldCount - 1
                strcommunity(i) = IIf(IsDBNull(oledbdataread.Item(i)), "", oledbdataread.Item(i))
            Next
        End If
        oledbdataread.Close()
    End Sub

    ''' <summary>
    ''' Fills the community member list with "[SELECT]" and the hostnames. The device in use stays
    ''' chosen when its hostname is in the list.
    ''' </summary>
    Private Sub filldevin_combobox()
        Dim strselected As String = device
        Dim i As Integer
        cbocomumember.Items.Clear()
        cbocomumember.Items.Add("[SELECT]")
        For i = 1 To UBound(strcommunity)
            cbocomumember.Items.Add(strcommunity(i))
        Next
        If cbocomumember.Items.Contains(strselected) Then
            cbocomumember.SelectedItem = strselected
        Else
            cbocomumember.SelectedIndex = 0
        End If
    End Sub

    Private Function fetch_devname(ByVal intrefid As Integer) As String
        Dim oledbcmd As OleDbCommand
        Dim drint As OleDbDataReader
        Dim strdevname As String = ""
        oledbcmd = New OleDbCommand("SELECT * from " & swdevtbl & " where dev_no = " & intrefid, con)
        drint = oledbcmd.ExecuteReader
        If drint.HasRows Then
            drint.Read()
            strdevname = drint(1)
        End If
        drint.Close()
        fetch_devname = strdevname
    End Function

    ''' <summary>
    ''' On exit the lab state is saved and the marker file removed, so the main window can open
    ''' another simulator.
    ''' </summary>
    Private Sub frmciscoswsimgui_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        save_labcompleted()
        checkfor_ccpopened()
    End Sub
End Class
