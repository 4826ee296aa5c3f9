' Builds the text of a simulated switch's saved configuration and its VTP status from per-device
' settings stored in a database table. Settings live in the table named by swvblestbl, one row per
' Config_Variable and one column per device, so each fetch helper selects a row by key and reads
' the cell in the column whose name matches deviceused. The fetch helpers return command lines,
' such as enable passwords, line passwords and per-port switchport settings, for callers to
' assemble. The two display routines replace buffer1 with finished output. The enable secret
' passes through Encrypt before it is shown.
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Partial Module modswitchsim

    ''' <summary>
    ''' Returns "enable secret" and "enable password" lines for the current device, with the secret
    ''' line first and the two joined by a newline. A stored value of "nill" suppresses its line, so
    ''' the result is empty only when both are "nill". The secret is shown encrypted and the
    ''' password in clear.
    ''' </summary>
    Private Function fetchenandsecretpass() As String
        Dim tempstr As String = ""
        Dim tempstr2 As String = ""
        fetchenandsecretpass = ""
        Dim chkconfigdt As New DataTable
        ' Only the first returned row is scanned. The column is matched to deviceused
        ' case-insensitively, the GoTo leaves both loops at once, and the Exit For stops after the
        ' first row even when no column matched. With no row or no matching column, tempstr stays
        ' empty.
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'enable_password' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:
        ' Clears the rows so the second Fill does not append to the first result.
        chkconfigdt.Rows.Clear()
        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'secret_password' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr2 = row(Col)
                    GoTo dis11
                End If
            Next col
            Exit For
        Next row
dis11:
        ' Only the literal "nill" counts as unset, so an empty value found below still produces an
        ' "enable secret" line.
        If tempstr2 <> "nill" Then
            tempstr2 = Encrypt(tempstr2)
            fetchenandsecretpass = "enable secret " & tempstr2
        End If
        If tempstr <> "nill" Then
            If fetchenandsecretpass <> "" Then
                fetchenandsecretpass = fetchenandsecretpass & vbNewLine & "enable password " & tempstr
            Else
                fetchenandsecretpass = "enable password " & tempstr
            End If
        End If
    End Function

    ''' <summary>
    ''' Encrypts with AES and returns Base64 text. Because the passphrase and salt are constants,
    ''' the key and IV never change, and the same input always gives the same output.
    ''' </summary>
    Private Function Encrypt(ByVal clearText As String) As String
        Dim EncryptionKey As String = "ENCRYPTION_KEY_PLACEHOLDER"
        ' The text is encoded as UTF-16, two bytes per character, so the ciphertext depends on
        ' this encoding and not only on the characters.
        Dim clearBytes As Byte() = Encoding.Unicode.GetBytes(clearText)
        Using encryptor As Aes = Aes.Create()
            Dim pdb As New Rfc2898DeriveBytes(EncryptionKey, New Byte() {&H0, &H1, &H2, &H3, &H4, &H5, _
             &H6, &H7})
            ' The key (32 bytes, so AES-256) and the IV (16 bytes) come from consecutive reads of
            ' one derivation stream, so the IV is the 16 bytes that follow the key. Swapping these
            ' two lines would change both values.
            encryptor.Key = pdb.GetBytes(32)
            encryptor.IV = pdb.GetBytes(16)
            Using ms As New MemoryStream()
                Using cs As New CryptoStream(ms, encryptor.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(clearBytes, 0, clearBytes.Length)
                    ' Closing the CryptoStream writes the final padded block into ms. Reading ms
                    ' before this point would miss that block.
                    cs.Close()
                End Using
                clearText = Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
        Return clearText
    End Function

    ''' <summary>
    ''' Builds the console-line section. The return variable starts as Nothing and joins as an empty
    ''' string, so the result always begins with a newline. A password gives "Password ..." and
    ''' "login" lines, while "nill" gives "transport input none".
    ''' </summary>
    Private Function fetchlineconsolpass1() As String
        Dim tempstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'lineconsole_pass' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:
        If tempstr <> "nill" Then
            fetchlineconsolpass1 = fetchlineconsolpass1 & vbNewLine & "line cons 0" & vbNewLine & "Password " & tempstr & _
                                   vbNewLine & "login"
        Else
            fetchlineconsolpass1 = fetchlineconsolpass1 & vbNewLine & "line cons 0" & vbNewLine & "transport input none"
        End If
    End Function

    ''' <summary>
    ''' Builds the vty 0 15 section the same way and keeps the trailing space after "0 15". With
    ''' "nill", only the line header is emitted.
    ''' </summary>
    Private Function fetch_linevtypass() As String
        Dim tempstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'linevty_pass' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:
        If tempstr <> "nill" Then
            fetch_linevtypass = fetch_linevtypass & vbNewLine & "line vty 0 15 " & vbNewLine & "Password " & tempstr & _
                                   vbNewLine & "login"
        Else
            fetch_linevtypass = fetch_linevtypass & vbNewLine & "line vty 0 15"
        End If
    End Function

    ''' <summary>
    ''' Returns the raw stored banner cell, or an empty string if no row or column matches.
    ''' </summary>
    Private Function fetch_bannerdet() As String
        Dim tempstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:
        chkconfigdt.Rows.Clear()
        Return tempstr
    End Function

    ''' <summary>
    ''' Returns the raw default-gateway cell for the device, or an empty string if none is found.
    ''' </summary>
    Private Function fetch_defgatewaydet() As String
        Dim tempstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo diss0
                End If
            Next col
            Exit For
        Next row
diss0:
        chkconfigdt.Rows.Clear()
        Return tempstr
    End Function

    ''' <summary>
    ''' Builds the interface lines for FastEthernet0/intportnum by reading keys named
    ''' "FastEthernet0/&lt;n&gt;_&lt;suffix&gt;" in a fixed order, and it writes only values that
    ''' differ from defaults. For port 3, the keys are FastEthernet0/3_vlan, _trunk_admode,
    ''' _security, _sec_max, _sec_violat_mode, _speed and _dtype. The MAC addresses come from
    ''' port_security under port "0/3". retstr is reused for every lookup, so a key with no row
    ''' leaves the previous key's value in place.
    ''' </summary>
    Private Function fetch_switchportdet(ByVal intportnum As Integer) As String
        fetch_switchportdet = ""
        Dim chkconfigdt As New DataTable
        Dim retstr As String = ""
        Dim strtemp As String
        Dim intdeviceid As Integer
        Dim intportnum2 As String = "0/" & intportnum
        ' The device id keys the port_security lookup at the end, which is separate from the
        ' column-per-device settings table.
        intdeviceid = functoret_finddeviceid()
        strtemp = "FastEthernet0/" & intportnum & "_vlan"

        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:
        ' The stored VLAN must be numeric text, because CInt raises an exception otherwise. VLAN 1
        ' is treated as the default and emits nothing, while 10 gives "switchport access vlan 10".
        Dim accvlan As Integer = CInt(retstr)
        If accvlan <> 1 Then
            fetch_switchportdet = "switchport access vlan " & accvlan
        End If
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_trunk_admode"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis2
                End If
            Next col
            Exit For
        Next row
dis2:
        ' Only "access" and "trunk" produce a mode line, and any other stored value adds nothing.
        Select Case retstr
            Case "access"
                If (fetch_switchportdet <> "") Then
                    fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport mode access"
                Else
                    fetch_switchportdet = "switchport mode access"
                End If
            Case "trunk"
                If (fetch_switchportdet <> "") Then
                    fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport mode trunk"
                Else
                    fetch_switchportdet = "switchport mode trunk"
                End If
        End Select
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_security"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis3
                End If
            Next col
            Exit For
        Next row
dis3:
        If retstr = "enable" Then
            If fetch_switchportdet = "" Then
                fetch_switchportdet = "switchport port-security"
            Else
                fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport port-security"
            End If
        End If
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_sec_max"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis4
                End If
            Next col
            Exit For
        Next row
dis4:
        ' A maximum other than 1 is appended with a leading newline even when nothing came before,
        ' so the result can then start with a newline. A value of 2 adds "switchport port-security
        ' maximum 2".
        Dim maxno As Integer = CInt(retstr)
        If maxno <> 1 Then
            fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport port-security maximum " & maxno
        End If
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_sec_violat_mode"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis5
                End If
            Next col
            Exit For
        Next row
dis5:
        ' "shutdown" is treated as the default violation mode and omitted. Any other value, such
        ' as "restrict", is written as stored.
        If retstr <> "shutdown" Then
            fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport port-security violation " & retstr
        End If
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_speed"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis6
                End If
            Next col
            Exit For
        Next row
dis6:
        ' "auto" speed is omitted, and any other value is written verbatim after "speed".
        If retstr <> "auto" Then
            If (fetch_switchportdet <> "") Then
                fetch_switchportdet = fetch_switchportdet & vbNewLine & "speed " & retstr
            Else
                fetch_switchportdet = "speed " & retstr
            End If

        End If
        chkconfigdt.Rows.Clear()

        strtemp = "FastEthernet0/" & intportnum & "_dtype"

        dbcmd2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dbcmd2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtemp)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    retstr = row(Col)
                    GoTo dis7
                End If
            Next col
            Exit For
        Next row
dis7:
        ' The duplex setting follows the same rule: "auto" is left out.
        If retstr <> "auto" Then
            If (fetch_switchportdet <> "") Then
                fetch_switchportdet = fetch_switchportdet & vbNewLine & "duplex " & retstr
            Else
                fetch_switchportdet = "duplex " & retstr
            End If
        End If
        Dim mac_ad As String = ""
        Dim stickymacad As String = ""
        ' Only the first matching port_security row is read. Column 1 holds the static MAC and
        ' column 2 the sticky MAC.
        Dim cmd2 As New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd2.Parameters.AddWithValue("@ref", intdeviceid)
        cmd2.Parameters.AddWithValue("@port", intportnum2)
        Dim dr As OleDbDataReader = cmd2.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            mac_ad = dr.Item(1)
            stickymacad = dr.Item(2)
        End If
        dr.Close()
        ' "UA" and an empty value both mean no address, so neither adds a line.
        If mac_ad <> "UA" And mac_ad <> "" Then
            fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport port-security mac-address " & mac_ad
        End If
        If stickymacad <> "UA" And stickymacad <> "" Then
            fetch_switchportdet = fetch_switchportdet & vbNewLine & "switchport port-security mac-address sticky " & stickymacad
        End If
    End Function

    ''' <summary>
    ''' Replaces buffer1 with the stored startup-config text plus a newline. The buffer is
    ''' overwritten, not appended to.
    ''' </summary>
    Private Sub disp_switch_startupconfig()
        Dim tempstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tempstr = row(Col)
                    GoTo dis1
                End If
            Next col
            Exit For
        Next row
dis1:

        buffer1 = tempstr & vbNewLine
    End Sub

    ''' <summary>
    ''' Fills buffer1 with a VTP status report. The VLAN count depends on the mode. In client mode,
    ''' all vlan_info rows are counted only when vtpdomainpassmodecheck succeeds, otherwise the
    ''' count is 0. In server mode, all rows are counted when the check passes, otherwise only this
    ''' switch's rows (ref_dev). Transparent mode always counts only this switch's rows. Any other
    ''' mode reports 0.
    ''' </summary>
    Private Sub disp_switch_vtpstatus()
        Dim intdeviceind As Integer = 0
        Dim num_vlans As Integer = 0
        intdeviceind = functoret_switchdevind()
        Dim vtp_md As String = findvtpmode(deviceused)
        Dim dr As OleDbDataReader
        If vtp_md = "client" Then
            If vtpdomainpassmodecheck() = True Then
                Dim cmd2 As New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                dr = cmd2.ExecuteReader
                dr.Read()
                num_vlans = dr(0)
                dr.Close()
            End If
        ElseIf vtp_md = "server" Then
            If vtpdomainpassmodecheck() = True Then
                Dim cmd2 As New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                dr = cmd2.ExecuteReader
                dr.Read()
                num_vlans = dr(0)
            Else
                Dim cmd2 As New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev = ?", Connection)
                cmd2.Parameters.AddWithValue("@ref_dev", intdeviceind)
                dr = cmd2.ExecuteReader
                dr.Read()
                num_vlans = dr(0)
            End If
            dr.Close()
        ElseIf vtp_md = "transparent" Then
            Dim cmd2 As New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev = ?", Connection)
            cmd2.Parameters.AddWithValue("@ref_dev", intdeviceind)
            dr = cmd2.ExecuteReader
            dr.Read()
            num_vlans = dr(0)
            dr.Close()
        End If
        Dim vtpdomainname As String = fetch_vtpdomainname(deviceused)
        Dim vtp_Prunval As String = fetch_vtp_prun()
        ' Each label is padded so the colon falls at column 33. For example, "VTP Version" has 11
        ' characters plus 21 spaces, which makes 32. The version, the VLAN limit and the disabled
        ' flags are fixed text, and the last-modified time is the current clock, not a stored
        ' time.
        buffer1 = "VTP Version" & Space(21) & ": 2" & vbNewLine & "Configuration Revision" & Space(10) & ": " & _
                            conf_Rev & vbNewLine & "Maximum VLANs supported locally" & Space(1) & ": 1005" & vbNewLine & _
                            "Number of existing VLANs" & Space(8) & ": " & num_vlans & vbNewLine & _
                            "VTP Operating Mode" & Space(14) & ": " & vtp_md & vbNewLine & _
                            "VTP Domain Name" & Space(17) & ": " & vtpdomainname & vbNewLine & _
                            "VTP Pruning Mode" & Space(16) & ": " & vtp_Prunval & vbNewLine & _
                            "VTP V2 Mode" & Space(21) & ": Disabled" & vbNewLine & _
                            "VTP Traps Generation" & Space(12) & ": Disabled" & vbNewLine & _
                            "MD5 digest" & Space(22) & ": <removed>" & vbNewLine & _
                            "Configuration last modified by 0.0.0.0 at " &
                             Date.Now.ToString("dd-MM-yy") & " " & Date.Now.ToString("HH:mm:ss") & vbNewLine


    End Sub

    ''' <summary>
    ''' Returns the stored VTP pruning value for the current device. Unlike the other helpers, it
    ''' omits CompareMethod.Text, so the column match follows the file's Option Compare setting. Its
    ''' Exit For leaves only the inner loop, so every row is scanned and the last match wins.
    ''' </summary>
    Private Function fetch_vtp_prun() As String
        Dim retstr As String = ""
        Dim chkconfigdt As New DataTable
        Dim dbcmd2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_prun' ", Connection)
        dbcmd2.Fill(chkconfigdt)
        For Each row As DataRow In chkconfigdt.Rows
            For Each Col As DataColumn In chkconfigdt.Columns
                If (StrComp(Col.ColumnName, deviceused) = 0) Then
                    retstr = row(Col)
                    Exit For
                End If
            Next col
        Next row
        Return retstr
    End Function

End Module
