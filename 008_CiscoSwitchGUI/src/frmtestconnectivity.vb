'Purpose             :   Checking Device is reachable or not using Ping and Traceroute.

Public Class frmtestconnectivity
    ''' <summary>
    ''' Sends a ping from the connected device: the destination is checked first, then the command
    ''' and the expected prompt go into shared variables before multicmdlevelcheck2 runs, and the
    ''' output is read back from response.
    ''' </summary>
    Private Sub butping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butping.Click
        Dim strhostname As String
        txtpingresponse.Text = ""
        strhostname = txtdestination.Text
        ' An empty destination stops here, before any validation or command is built.
        If strhostname = "" Then
            MsgBox("Enter destination IP address or hostname", MsgBoxStyle.OkOnly, "CYDEVEX")
            txtdestination.Focus()
            Return
        End If

        Dim ipaddress As Integer
        Dim hostname As Integer
        ' InStr gives a 1-based position or 0, so any dot sends the text to IP address validation
        ' and anything without a dot is checked as a hostname.
        ipaddress = InStr(txtdestination.Text, ".")
        hostname = InStr(txtdestination.Text, ":")

        If ipaddress > 0 Then
            Dim strret As Boolean
            strret = CheckValidate(txtdestination.Text)
            If strret = False Then
                MsgBox("Enter the valid ip address or Destination host name", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Return
            End If
        Else
            Dim blnhostname As Boolean
            blnhostname = validate_hostname(txtdestination.Text)
            If blnhostname = False Then
                MsgBox("Enter the valid hostname", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Return
            End If
        End If

        ' The prompt must be set before multicmdlevelcheck2 runs: ":" when dev_used_ind is 3,
        ' otherwise "#".
        If dev_used_ind = 3 Then
            prompt = ":"
        Else
            prompt = "#"
        End If
        query_rec = "ping " & txtdestination.Text
        multicmdlevelcheck2()
        txtpingresponse.Text = response

    End Sub
    ''' <summary>
    ''' Returns True only when every character is an ASCII digit or letter and the length is at most
    ''' 40; for example "core1" passes, while "sw-01" fails at "-" (code 45), and an empty string
    ''' fails because the loop never sets validchar.
    ''' </summary>
    Private Function validate_hostname(ByVal strhostname As String) As Boolean
        Dim Asciichar As Integer
        Dim validchar As Boolean
        Dim strhostnamechar As String
        Dim status As Boolean = False
        Dim strlen As Integer
        Dim hostname As Integer
        ' The length is saved now because the loop below cuts the string down one character at a
        ' time.
        strlen = Len((strhostname))
        validchar = False
        For hostname = 1 To Len(strhostname)
            strhostnamechar = (Microsoft.VisualBasic.Left(strhostname, 1))
            Asciichar = Asc(strhostnamechar)
            If (Asciichar >= 48 And Asciichar <= 57) Or (Asciichar >= 65 And Asciichar <= 90) Or (Asciichar >= 97 And Asciichar <= 122) Then
                validchar = True
            Else
                validchar = False
                Exit For
            End If
            ' Drops the character just checked, so the next pass's Left(…, 1) reads the following
            ' character.
            strhostname = Microsoft.VisualBasic.Right(strhostname, Len(strhostname) - 1)
        Next hostname

        ' Return True If valid else false
        If strlen <= 40 And validchar = True Then
            status = True
        End If
        Return status
    End Function
    ''' <summary>
    ''' Works like the ping handler, but with traceroute, and the prompt is set before the empty
    ''' check; the text box is filled only when a command was actually sent.
    ''' </summary>
    Private Sub buttraceroute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttraceroute.Click
        Dim ipaddress As Integer
        Dim hostname As Integer
        txtpingresponse.Text = ""
        ' response is cleared before any command runs.
        response = ""
        ipaddress = InStr(txtdestination.Text, ".")
        hostname = InStr(txtdestination.Text, ":")
        If dev_used_ind = 3 Then
            prompt = ":"
        Else
            prompt = "#"
        End If
        If txtdestination.Text = "" Then
            MsgBox("Enter destination IP address or hostname", MsgBoxStyle.OkOnly, "CYDEVEX")
            txtdestination.Focus()
            Return
        End If
        If ipaddress > 0 Then
            Dim strret As Boolean
            strret = CheckValidate(txtdestination.Text)
            If strret = False Then
                MsgBox("Enter the valid ip address or Destination host name", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Return
            Else
                query_rec = "traceroute " & txtdestination.Text
                multicmdlevelcheck2()
            End If
        Else
            Dim blnhostname As Boolean
            blnhostname = validate_hostname(txtdestination.Text)
            If blnhostname = False Then
                MsgBox("Enter the valid hostname", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Return
            Else
                query_rec = "traceroute " & txtdestination.Text
                multicmdlevelcheck2()
            End If
        End If
        txtpingresponse.Text = response

    End Sub

    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close started by the user clears blnisfrunning; other close reasons leave the flag as
    ''' it is.
    ''' </summary>
    Private Sub frmtestconnectivity_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False

        End Select
    End Sub
End Class
