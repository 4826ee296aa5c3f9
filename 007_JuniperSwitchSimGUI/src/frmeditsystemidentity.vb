''' <summary>
''' A form for system identity settings. On load it reads the device's block from jconfig_pmt.jcf
''' and sends each recognised setting line to a parser for that setting; only the host name parser
''' fills a control, txthostname. The OK button shows a message and closes the form without saving.
''' The validation helpers check a single string: a prefixed IPv4 address, a domain name or a host
''' name, by character class, length and numeric range. When the user closes the form, the shared
''' flag blnbutendis is cleared.
''' </summary>
Public Class frmeditsystemidentity

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        MsgBox("You must have full version to run this feature")
        Me.Close()
    End Sub

    Private Function checkfor_ipaddress_format(ByVal identifier_value As String) As Boolean
        Dim intcharval As Integer
        Dim strcharchk As Boolean
        ' Apostrophes are doubled before the value is split.
        identifier_value = Replace(identifier_value, "'", "''")

        Dim strword() As String
        strword = Split(identifier_value, "/")
        ' Exactly one "/" is required, giving an address part and a prefix length.
        If UBound(strword) = 1 Then
            If number_check(strword(1)) = True Then
                ' The prefix length must lie between 0 and 24 inclusive.
                If CDbl(strword(1)) >= 0 And CDbl(strword(1)) <= 24 Then
                    Dim strip() As String
                    strip = Split(strword(0), ".")
                    ' The address must split into four dot-separated parts.
                    If UBound(strip) = 3 Then
                        Dim jfcnt As Integer
                        For jfcnt = 0 To UBound(strip)
                            checkfor_ipaddress_format = False
                            If strip(jfcnt) <> "" Then
                                If CDbl(strip(jfcnt)) >= 0 And CDbl(strip(jfcnt)) <= 255 Then
                                    checkfor_ipaddress_format = True
                                Else
                                    Exit For '** out of jfcnt
                                End If
                            End If
                        Next


                    End If
                End If
            End If
        End If
    End Function
    Private Function condto_checkdomainname(ByVal identifier_value As String) As Boolean
        Dim strremstr As String
        Dim ifcnt As Integer
        Dim strseg As String
        Dim intcharval As Integer
        Dim strcharchk As Boolean
        strremstr = identifier_value

        ' Walks the string one character at a time by taking its first character and then dropping
        ' it; a character that is not a digit, an ASCII letter or "." stops the walk with
        ' strcharchk False.
        For ifcnt = 1 To Len(identifier_value)
            strseg = Strings.Left(strremstr, 1)
            intcharval = Asc(strseg)
            If (intcharval >= 48 And intcharval <= 57) Or (intcharval >= 65 And intcharval <= 90) Or (intcharval >= 97 And intcharval <= 122) Or intcharval = 46 Then
                strcharchk = True
            Else
                strcharchk = False
                Exit For
            End If
            strremstr = Strings.Right(strremstr, Len(strremstr) - 1)

        Next
        ' Accepts only 1 to 10 characters that all passed the walk; an empty string skips the loop
        ' and fails the length test. For example, "lab.local" (9 characters) passes and
        ' "my-domain" fails on "-".
        If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And strcharchk Then
            condto_checkdomainname = True
        End If
    End Function
    Private Function condto_checkhostname(ByVal identifier_value As String) As Boolean
        Dim strremstr As String
        Dim ifcnt As Integer
        Dim strseg As String
        Dim intcharval As Integer
        Dim strcharchk As Boolean
        strremstr = identifier_value

        For ifcnt = 1 To Len(identifier_value)
            strseg = Strings.Left(strremstr, 1)
            intcharval = Asc(strseg)
            ' Same walk as the domain check, but "." is not allowed, so "sw1" passes and "sw.1"
            ' fails.
            If (intcharval >= 48 And intcharval <= 57) Or (intcharval >= 65 And intcharval <= 90) Or (intcharval >= 97 And intcharval <= 122) Then
                strcharchk = True
            Else
                strcharchk = False
                Exit For
            End If
            strremstr = Strings.Right(strremstr, Len(strremstr) - 1)
        Next
        If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And strcharchk Then
            condto_checkhostname = True
        End If
    End Function

    Private Sub frmeditsystemidentity_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub frmeditsystemidentity_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If dev_used_ind = 2 Then
        End If
        fetch_systemidentity_details()
    End Sub
    Private Sub fetch_systemidentity_details()
        Dim fs As Integer  '** file identifier
        Dim tstring As String
        Dim filename As String
        fs = FreeFile()
        filename = App_path() & "\jconfig_pmt.jcf"
        FileOpen(fs, filename, OpenMode.Input)
        ' Scans for the line "Begin " followed by the device name, compared untrimmed, then reads
        ' that device's settings until a trimmed "End" line or the end of the file.
        Do Until EOF(fs)
            tstring = LineInput(fs)
            '**  fetch details only for the device
            If tstring = "Begin " & system_device Then

                Do
                    If EOF(fs) = True Then
                        Exit Do
                    End If
                    tstring = LineInput(fs)
                    tstring = Trim(tstring)
                    If tstring = "End" Then
                        Exit Do
                    End If

                    ' Each setting is recognised by its keyword at the very start of the trimmed
                    ' line; "hostname " needs its trailing space, and any other line is ignored.
                    If InStr(tstring, "backup-router") = 1 Then
                        proctofetch_backuprouter(tstring)
                    ElseIf InStr(tstring, "hostname ") = 1 Then
                        proctofetch_hostname(tstring)
                    ElseIf InStr(tstring, "domain-name") = 1 Then
                        proctofetch_domainname(tstring)
                    ElseIf InStr(tstring, "name-server") = 1 Then
                        proctofetch_nameserver(tstring)
                    ElseIf InStr(tstring, "encrypted-password") = 1 Then
                        proctofetch_rootpasswd(tstring)
                    End If
                Loop
            End If
        Loop
        FileClose(fs)
    End Sub
    Private Sub proctofetch_rootpasswd(ByVal strnewline As String)
        Dim strword() As String
        Dim strpswd As String
        ' Each parser takes the text between the first and second "=" and trims it, so every
        ' recognised line is expected to contain "="; the value "unassigned" marks a setting that
        ' has no value.
        strword = Split(strnewline, "=")
        strpswd = strword(1)
        strpswd = Trim(strpswd)

        If strpswd <> "unassigned" Then

        End If
    End Sub
    Private Sub proctofetch_nameserver(ByVal strnewline As String)
        Dim strword() As String
        Dim strnameserv As String
        strword = Split(strnewline, "=")
        strnameserv = strword(1)
        strnameserv = Trim(strnameserv)

        If strnameserv <> "unassigned" Then

        End If
    End Sub
    Private Sub proctofetch_domainname(ByVal strnewline As String)
        Dim strword() As String
        Dim strdomname As String
        strword = Split(strnewline, "=")
        strdomname = strword(1)
        strdomname = Trim(strdomname)

        If strdomname <> "unassigned" Then

        End If
    End Sub
    Private Sub proctofetch_hostname(ByVal strnewline As String)
        Dim strword() As String
        Dim strhostname As String
        strword = Split(strnewline, "=")
        strhostname = strword(1)
        strhostname = Trim(strhostname)

        ' Only a host name other than "unassigned" is copied into txthostname.
        If strhostname <> "unassigned" Then
            txthostname.Text = strhostname
        End If
    End Sub
    Private Sub proctofetch_backuprouter(ByVal strnewline As String)
        Dim strword() As String
        Dim strback As String
        strword = Split(strnewline, "=")
        strback = strword(1)
        strback = Trim(strback)

        If strback <> "unassigned" Then

        End If
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
