' Builds the text a simulated switch prints for its startup configuration and VTP status, reading
' per-device settings from the database through the shared Connection. Most helpers query the
' swvblestbl table for one Config_Variable row and read the column whose name matches deviceused,
' so each device keeps its values in its own column. The fetch functions return configuration
' lines joined by vbCrLf for a caller to assemble, while the two disp_ subs write finished text
' into the shared buffer1. A setting equal to its default, or to the marker "nill", produces no
' line, so only changed settings appear.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Partial Module modswitchsim
    ''' <summary>
    ''' Returns the interface-level lines for FastEthernet0/intportnum by reading seven settings one
    ''' after another and then that port's row in port_security. DataValue is reused across all the
    ''' lookups, so a lookup that finds no row leaves the previous setting's value in place.
    ''' </summary>
    Private Function fetch_switchportdet(ByVal intportnum As Integer) As String
        Dim dt As New DataTable
        Dim strswitch As String = ""
        Dim DataValue As String = ""
        Dim strQuery As String
        Dim intdevid As Integer
        Dim dr As OleDbDataReader
        Dim mac1 As String = ""
        Dim mac2 As String = ""
        ' The port_security table keys ports without the interface prefix, so port 3 becomes
        ' "0/3".
        Dim strfaident As String = "0/" & intportnum

        ' The device id becomes the ref value when port_security is queried further down.
        intdevid = functoret_finddeviceid()

        strQuery = "FastEthernet0/" & intportnum & "_vlan"
        Dim da12345 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da12345.Fill(dt)

        ' Only the first row is examined, because both GoTo statements leave after it whether or
        ' not a matching column was found. If no row comes back, DataValue keeps its earlier
        ' value; this block and the six lookups after it all use the same pattern.
        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:

        ' VLAN 1 is the default and is left out, so a stored 10 yields "switchport access vlan
        ' 10". If DataValue is still empty here, CInt raises an exception.
        If Not CInt(DataValue) = 1 Then
            strswitch = "switchport access vlan " & CInt(DataValue)
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_trunk_admode"
        Dim da1 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da1.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump
                End If
            Next
            GoTo jump
        Next
jump:

        ' Only the values "access" and "trunk" add a line; any other stored mode adds nothing.
        If DataValue = "access" Then
            If Not strswitch = "" Then
                strswitch = strswitch & vbCrLf & "switchport mode access"
            Else
                strswitch = "switchport mode access"
            End If
        ElseIf DataValue = "trunk" Then
            If Not strswitch = "" Then
                strswitch = strswitch & vbCrLf & "switchport mode trunk"
            Else
                strswitch = "switchport mode trunk"
            End If
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_security"
        Dim da2 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da2.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump3
                End If
            Next
            GoTo jump3
        Next
jump3:

        ' The line is added only for "enable"; other values leave strswitch unchanged.
        If DataValue = "enable" Then
            If strswitch = "" Then
                strswitch = "switchport port-security"
            Else
                strswitch = strswitch & vbCrLf & "switchport port-security"
            End If
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_sec_max"
        Dim da3 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da3.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump4
                End If
            Next
            GoTo jump4
        Next
jump4:

        ' A maximum of 1 is the default and is omitted, so 4 gives "switchport port-security
        ' maximum 4". The vbCrLf is added even when strswitch is still empty, so the result can
        ' start with a blank line.
        If CInt(DataValue) <> 1 Then
            strswitch = strswitch & vbCrLf & "switchport port-security maximum " & CInt(DataValue)
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_sec_violat_mode"
        Dim da4 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da4.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump5
                End If
            Next
            GoTo jump5
        Next
jump5:

        ' "shutdown" is treated as the default and omitted, so a stored "restrict" yields
        ' "switchport port-security violation restrict".
        If DataValue <> "shutdown" Then
            strswitch = strswitch & vbCrLf & "switchport port-security violation " & DataValue
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_speed"
        Dim da5 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da5.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump6
                End If
            Next
            GoTo jump6
        Next
jump6:

        ' "auto" is the default speed, so only a fixed value such as 100 produces "speed 100".
        If Not DataValue = "auto" Then
            If Not strswitch = "" Then
                strswitch = strswitch & vbCrLf & "speed " & DataValue
            Else
                strswitch = "speed " & DataValue
            End If
        End If

        dt.Rows.Clear()
        strQuery = "FastEthernet0/" & intportnum & "_dtype"
        Dim da6 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strQuery & "' ", Connection)
        da6.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump7
                End If
            Next
            GoTo jump7
        Next
jump7:

        ' The _dtype setting becomes the duplex line; "auto" is the default and adds nothing.
        If Not DataValue = "auto" Then
            If Not strswitch = "" Then
                strswitch = strswitch & vbCrLf & "duplex " & DataValue
            Else
                strswitch = "duplex " & DataValue
            End If
        End If

        ' Column 1 of the first matching row holds the static MAC and column 2 holds the sticky
        ' MAC. Only that first row is read.
        Dim com2 As New OleDbCommand("select * from port_security where ref=" & intdevid & " and port='" & strfaident & "'", Connection)
        dr = com2.ExecuteReader

        If dr.HasRows Then
            dr.Read()
            mac1 = dr(1)
            mac2 = dr(2)
        End If
        dr.Close()

        ' "UA" and an empty string both mean no address is assigned, so neither produces a
        ' mac-address line.
        If Not mac1 = "UA" And Not mac1 = "" Then
            strswitch = strswitch & vbCrLf & "switchport port-security mac-address " & mac1
        End If

        If Not mac2 = "UA" And Not mac2 = "" Then
            strswitch = strswitch & vbCrLf & "switchport port-security mac-address sticky " & mac2
        End If

        fetch_switchportdet = strswitch
    End Function

    ''' <summary>
    ''' Builds the enable lines from the enable_password and secret_password settings. Either
    ''' setting may be "nill", and then its line is omitted; if both are "nill", the function
    ''' returns an empty string.
    ''' </summary>
    Private Function fetchenandsecretpass() As String
        Dim DataValue1 As String = ""
        Dim DataValue2 As String = ""

        Dim dt As New DataTable
        Dim strswitch As String = ""

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'enable_password' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue1 = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:
        dt.Rows.Clear()

        Dim da1 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'secret_password' ", Connection)
        da1.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue2 = dtRow(dc)
                    GoTo jump2
                End If
            Next
            GoTo jump2
        Next
jump2:

        ' The secret line is placed before the password line. Its value is shown as the Base64
        ' output of Encrypt, not the stored text.
        If Not DataValue2 = "nill" Then
            DataValue2 = Encrypt(DataValue2)
            strswitch = "enable secret " & DataValue2
        End If

        If Not DataValue1 = "nill" Then
            If Not strswitch = "" Then
                strswitch = strswitch & vbCrLf & "enable password " & DataValue1
            Else
                strswitch = "enable password " & DataValue1
            End If
        End If

        fetchenandsecretpass = strswitch
    End Function

    ''' <summary>
    ''' AES-encrypts the UTF-16 bytes of clearText and returns the Base64 form. The key and IV are
    ''' derived from fixed inputs, so the same text always yields the same output.
    ''' </summary>
    Private Function Encrypt(clearText As String) As String


        Dim EncryptionKey As String = "ENCRYPTION_KEY_PLACEHOLDER"
        Dim clearBytes As Byte() = Encoding.Unicode.GetBytes(clearText)
        Using encryptor As Aes = Aes.Create()
            ' The PBKDF2 byte stream supplies the 32-byte AES-256 key first and then the next 16
            ' bytes as the IV, so the order of the two GetBytes calls determines both values.
            Dim pdb As New Rfc2898DeriveBytes(EncryptionKey, Encoding.ASCII.GetBytes("SALT_PLACEHOLDER"))
            encryptor.Key = pdb.GetBytes(32)
            encryptor.IV = pdb.GetBytes(16)
            Using ms As New MemoryStream()
                Using cs As New CryptoStream(ms, encryptor.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(clearBytes, 0, clearBytes.Length)
                    ' Closing the CryptoStream writes the final padded block into ms; without it,
                    ' ms.ToArray would miss the last block.
                    cs.Close()
                End Using
                clearText = Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
        Encrypt = clearText
    End Function

    ''' <summary>
    ''' Returns the console line section, starting with a vbCrLf. A stored password gives password
    ''' and login lines, while "nill" gives "transport input none" instead.
    ''' </summary>
    Private Function fetchlineconsolpass1() As String
        Dim DataValue As String = ""
        Dim dt As New DataTable
        Dim strswitch As String = ""

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'lineconsole_pass' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:

        If Not DataValue = "nill" Then
            strswitch = strswitch & vbCrLf & "line cons 0" & vbCrLf & "Password " & DataValue & vbCrLf & "login"
        Else
            strswitch = strswitch & vbCrLf & "line cons 0" & vbCrLf & "transport input none"
        End If
        fetchlineconsolpass1 = strswitch
    End Function

    ''' <summary>
    ''' Returns the vty section, starting with a vbCrLf; when the stored value is "nill", only the
    ''' header line is returned. The header keeps a trailing space after "0 15".
    ''' </summary>
    Private Function fetch_linevtypass() As String
        Dim DataValue As String = ""
        Dim dt As New DataTable
        Dim strswitch As String = ""

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'linevty_pass' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:

        If Not DataValue = "nill" Then
            strswitch = strswitch & vbCrLf & "line vty 0 15 " & vbCrLf & "Password " & DataValue & vbCrLf & "login"
        Else
            strswitch = strswitch & vbCrLf & "line vty 0 15"
        End If

        fetch_linevtypass = strswitch
    End Function

    ''' <summary>
    ''' Returns the stored banner text unchanged, or an empty string when no row matches.
    ''' </summary>
    Private Function fetch_bannerdet() As String
        Dim dt As New DataTable
        Dim strswitch As String = ""
        Dim DataValue As String = ""

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:
        dt.Rows.Clear()
        strswitch = DataValue
        fetch_bannerdet = strswitch
    End Function

    ''' <summary>
    ''' Returns the stored default gateway unchanged, or an empty string when no row matches.
    ''' </summary>
    Private Function fetch_defgatewaydet() As String
        Dim dt As New DataTable
        Dim strswitch As String = ""
        Dim DataValue As String = ""

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:
        dt.Rows.Clear()

        strswitch = DataValue

        fetch_defgatewaydet = strswitch
    End Function

    ''' <summary>
    ''' Replaces buffer1 with the stored startup-config text and a trailing line break, rather than
    ''' rebuilding that text from the fetch functions above.
    ''' </summary>
    Private Sub disp_switch_startupconfig()
        Dim DataValue As String = ""
        Dim dt As New DataTable

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    DataValue = dtRow(dc)
                    GoTo jump1
                End If
            Next
            GoTo jump1
        Next
jump1:

        buffer1 = DataValue & vbCrLf
    End Sub


    ''' <summary>
    ''' Writes a VTP status report into buffer1, where the VLAN count depends on the device's VTP
    ''' mode. A mode other than client, server or transparent leaves the count at 0.
    ''' </summary>
    Private Sub disp_switch_vtpstatus()

        Dim vlancount As Integer = 0
        Dim devind As Integer = 0
        Dim strvtpmode As String
        Dim dr As OleDbDataReader

        devind = functoret_switchdevind()

        strvtpmode = findvtpmode(deviceused)
        ' A client reports all VLANs only when vtpdomainpassmodecheck passes; otherwise it reports
        ' 0.
        If strvtpmode = "client" Then
            If vtpdomainpassmodecheck() = True Then
                Dim com5 As New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                dr = com5.ExecuteReader
                dr.Read()
                vlancount = dr(0)
                dr.Close()
            End If
        ElseIf strvtpmode = "server" Then
            ' A server that passes the check counts VLANs from every device, while one that fails
            ' counts only rows whose ref_dev equals its own index. A transparent switch always
            ' uses the local count.
            If vtpdomainpassmodecheck() = True Then
                'get all vlans....local and nonlocal
                Dim com5 As New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                dr = com5.ExecuteReader
                dr.Read()
                vlancount = dr(0)
            Else
                Dim com5 As New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & devind, Connection)
                dr = com5.ExecuteReader
                dr.Read()
                vlancount = dr(0)
            End If
            dr.Close()
        ElseIf strvtpmode = "transparent" Then
            Dim com5 As New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & devind, Connection)
            dr = com5.ExecuteReader
            dr.Read()
            vlancount = dr(0)
            dr.Close()
        End If

        Dim domainname As String
        Dim prunval As String

        domainname = fetch_vtpdomainname(deviceused)
        prunval = fetch_vtp_prun()
        ' Each label is padded with Space so the colon lands at column 33; for example, "VTP
        ' Version" is 11 characters plus 21 spaces. The last-modified stamp is the current clock
        ' time, not a stored time.
        buffer1 = "VTP Version" & Space(21) & ": 2" & vbNewLine & _
           "Configuration Revision" & Space(10) & ": " & conf_Rev & vbNewLine & _
           "Maximum VLANs supported locally" & Space(1) & ": 1005" & vbNewLine & _
           "Number of existing VLANs" & Space(8) & ": " & vlancount & vbNewLine & _
           "VTP Operating Mode" & Space(14) & ": " & strvtpmode & vbNewLine & _
           "VTP Domain Name" & Space(17) & ": " & domainname & vbNewLine & _
           "VTP Pruning Mode" & Space(16) & ": " & prunval & vbNewLine & _
           "VTP V2 Mode" & Space(21) & ": Disabled" & vbNewLine & _
           "VTP Traps Generation" & Space(12) & ": Disabled" & vbNewLine & _
           "MD5 digest" & Space(22) & ": <removed>" & vbNewLine & _
           "Configuration last modified by 0.0.0.0 at " & Date.Now.ToString("dd-MM-yy") & " " & Date.Now.ToString("HH:mm:ss") & vbNewLine

    End Sub

    ''' <summary>
    ''' Returns the device's vtp_prun value, or an empty string if there is none. Unlike the lookups
    ''' above, StrComp here follows the Option Compare setting instead of forcing a text comparison.
    ''' </summary>
    Private Function fetch_vtp_prun() As String
        Dim vtppruningstring As String = ""
        Dim dt As New DataTable

        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_prun' ", Connection)
        da.Fill(dt)

        For Each dtRow As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                ' Exit For leaves only the column loop, so every row is still scanned and the last
                ' matching row sets the result.
                If StrComp(dc.ColumnName, deviceused) = 0 Then
                    vtppruningstring = dtRow(dc)
                    Exit For
                End If
            Next
        Next
        fetch_vtp_prun = vtppruningstring
    End Function


End Module
