' Renders a device's VLAN, PoE, VSTP and STP settings as indented, brace-nested text blocks read
' over the shared OleDb connection con. Each top-level builder resolves the device number from
' dev_names with a like match on system_device, then turns each row of a per-device table into one
' block. functoret_vstpdet calls functoret_vstpintdet once per VLAN row to nest that VLAN's
' interface blocks. functoret_stpprotocoldet builds its interface blocks inline. Zero or "UA"
' column values are replaced with fixed defaults or "unassigned" before printing.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Returns one vlan/unit/family inet block per vlan_details_pmt row of the device, skipping
    ''' logical interface 0; with no such rows it returns an empty string.
    ''' </summary>
    Private Function functo_retvlanintdet() As String
        Dim str8 As String = ""
        Dim devicenum As Integer
        Dim cmd1 As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd1.Parameters.AddWithValue("@dev_name", system_device)
        Dim dtr As OleDbDataReader = cmd1.ExecuteReader
        dtr.Read()
        ' Only the first row matched by the like comparison is read, so wildcard characters in
        ' system_device can select a different device; the lookup expects at least one match.
        devicenum = dtr.Item("dev_num")
        dtr.Close()
        Dim cmd As OleDbCommand = New OleDbCommand("select logical_interface_number,address from vlan_details_pmt where dev_ref=? and logical_interface_number<>0", con)
        cmd.Parameters.AddWithValue("@dev_ref", devicenum)
        dtr = cmd.ExecuteReader()
        While dtr.Read()
            str8 = str8 & "           vlan{" & vbCrLf & Space(15) & " unit " & dtr(0) & "{" & vbCrLf & Space(20) & " family inet{" & vbCrLf & Space(25) & "address = " & dtr.Item(1) & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf
        End While
        dtr.Close()

        Return str8
    End Function

    ''' <summary>
    ''' Builds the interface lines into str7 first, then reads the device-wide guard band and
    ''' management mode, and wraps both in a poe block. The function name is assigned only for the
    ''' three device_cat values tested below. For any other category it returns Nothing.
    ''' </summary>
    Private Function functoret_poedet() As String
        Dim str7 As String = ""
        Dim devnum As Integer
        Dim popint As String
        Dim popvalue As String
        Dim dtr2 As OleDbDataReader
        Dim guardvalue As String = ""

        Dim cmd8 As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd8.Parameters.AddWithValue("@dev_name", system_device)
        dtr2 = cmd8.ExecuteReader
        dtr2.Read()
        devnum = dtr2.Item("dev_num")
        dtr2.Close()

        Dim cmd7 As OleDbCommand = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=?", con)
        cmd7.Parameters.AddWithValue("@dev_num", devnum)
        dtr2 = cmd7.ExecuteReader()
        While dtr2.Read()
            ' Columns are used by position: 0 interface name, 1 enabled flag, 2 maximum power, 3
            ' priority, with "UA" printed as "low".
            popvalue = dtr2(3)
            If popvalue = "UA" Then
                popvalue = "low"
            End If
            If dtr2(1) = True Then
                popint = "enable"
            Else
                popint = "disable"
            End If
            str7 = str7 & Space(10) & " interface " & dtr2(0) & "{" & vbCrLf & Space(15) & "int_status = " & popint & vbCrLf & Space(15) & "maximum-power = " & dtr2(2) & vbCrLf & Space(15) & "priority = " & popvalue & vbCrLf & Space(10) & "}" & vbCrLf
        End While
        dtr2.Close()
        Dim cmd6 As OleDbCommand = New OleDbCommand("select * from poe_details_pmt where dev_ref=?", con)
        cmd6.Parameters.AddWithValue("@dev_ref", devnum)
        dtr2 = cmd6.ExecuteReader()
        ' guard_band and poemanage are class fields, not reset here. When the device has no
        ' poe_details_pmt row, they keep whatever values an earlier call left. A null guard band
        ' is stored as 0.
        If dtr2.HasRows Then
            dtr2.Read()
            guard_band = IIf(IsDBNull(dtr2.Item(0)), 0, dtr2.Item(0))
            poemanage = dtr2.Item(1)
        End If
        Dim g As Integer = guard_band
        Dim m As Object = poemanage
        ' m is an Object, so this comparison is late-bound. An empty management value prints as
        ' "class".
        If m = "" Then
            m = "class"
        End If
        ' guardvalue is a String, so both branches give the integer's text. For example, g = 0
        ' yields "0" and g = 15 yields "15".
        If g = 0 Then
            guardvalue = 0
        Else
            guardvalue = g
        End If
        ' For an EX3200-24P with guard band 0 and management "static", the result opens with
        ' "poe{", then "guard-band = 0" and "management = static", then every interface block,
        ' then the closing brace.
        If device_cat = "EX2200-24P-4G" Or device_cat = "EX3200-24P" Or device_cat = "EX3200-24T" Then
            functoret_poedet = "      poe{" & vbCrLf & Space(10) & "guard-band = " & guardvalue & vbCrLf & Space(10) & "management = " & m & vbCrLf & str7 & vbCrLf & Space(5) & "}"
        End If

    End Function

    ''' <summary>
    ''' Emits one vlan block per vstp_details_pmt row matching both the device number and name.
    ''' Column 3 is the VLAN name, 4 bridge-priority, 5 hello-time, 6 forward-delay and 7 max-age.
    ''' Zero timers become 2, 15 and 20.
    ''' </summary>
    Private Function functoret_vstpdet() As String

        Dim devnum As Integer
        Dim vstpdetstr As String = ""
        Dim devnumint As Integer
        Dim vstpholdtime As Integer
        Dim fdelay As Integer
        Dim vstpintdet As String
        Dim cmd7 As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd7.Parameters.AddWithValue("@dev_name", system_device)
        Dim dtr1 As OleDbDataReader = cmd7.ExecuteReader
        dtr1.Read()
        devnum = dtr1.Item("dev_num")
        dtr1.Close()
        Dim cmd6 As OleDbCommand = New OleDbCommand("select * from vstp_details_pmt where dev_num=? and dev_name=?", con)
        cmd6.Parameters.AddWithValue("@dev_num", devnum)
        cmd6.Parameters.AddWithValue("@dev_name", system_device)
        dtr1 = cmd6.ExecuteReader()
        While dtr1.Read()
            fdelay = dtr1.Item(6)
            vstpholdtime = dtr1.Item(5)
            devnumint = dtr1.Item(7)
            If vstpholdtime = 0 Then
                vstpholdtime = 2
            End If
            If fdelay = 0 Then
                fdelay = 15
            End If
            If devnumint = 0 Then
                devnumint = 20
            End If
            ' Runs while dtr1 is still open, issuing further commands on the same connection for
            ' each VLAN row.
            vstpintdet = functoret_vstpintdet(dtr1.Item(3), devnum)
            vstpdetstr = vstpdetstr & Space(16) & "vlan " & dtr1.Item(3) & "{" & vbCrLf & Space(20) & "bridge-priority = " & dtr1.Item(4) & vbCrLf & Space(20) & "forward-delay = " & fdelay & vbCrLf & Space(20) & "hello-time = " & vstpholdtime & vbCrLf & Space(20) & "max-age = " & devnumint & vbCrLf & vstpintdet & vbCrLf & Space(16) & "}" & vbCrLf
        End While
        dtr1.Close()

        ' With no VSTP rows the wrapper is still returned, holding only the protocols and vstp
        ' braces.
        functoret_vstpdet = Space(6) & "protocols{" & vbCrLf & Space(11) & "vstp{" & vbCrLf & vstpdetstr & vbCrLf &
                            Space(10) & "}" & vbCrLf & Space(5) & "}"

    End Function

    ''' <summary>
    ''' For every interface of device intdevnum, settings come from the first source found. It tries
    ''' a row for this exact interface and VLAN, then a row whose int_name is "all" for the same
    ''' VLAN, then fixed defaults. Each branch assigns all eight values, so nothing carries over
    ''' from the previous interface.
    ''' </summary>
    Private Function functoret_vstpintdet(ByVal vlanname As String, ByVal intdevnum As Integer) As String
        Dim intvlanret As String = ""
        Dim j As String = "all"
        Dim edge As String = ""
        Dim mode As String = ""
        Dim rootport As String = ""
        Dim cost As Integer
        Dim intstatus As String = ""
        Dim bpdutactionblock As String = ""
        Dim bpduactionlog As String = ""
        Dim vstpintdet1 As String
        Dim cmd8 As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=?", con)
        cmd8.Parameters.AddWithValue("@dev_num", intdevnum)
        Dim dtr00 As OleDbDataReader = cmd8.ExecuteReader
        While dtr00.Read
            vstpintdet1 = dtr00.Item(0)

            Dim cmd As OleDbCommand = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name=? and vlan_name=?", con)
            cmd.Parameters.AddWithValue("@dev_name", system_device)
            cmd.Parameters.AddWithValue("@int_name", vstpintdet1)
            cmd.Parameters.AddWithValue("@vlan_name", vlanname)
            Dim dtr01 As OleDbDataReader = cmd.ExecuteReader
            Dim priority As Long

            ' Columns by position: 5 bpdu block action, 6 bpdu log action, 7 disabled flag, 8
            ' cost, 9 edge, 10 mode, 11 no-root-port, 12 priority. A zero priority becomes 128 and
            ' a zero cost becomes 19.
            If dtr01.HasRows = True Then
                dtr01.Read()
                bpdutactionblock = dtr01.Item(5)
                If bpdutactionblock = "UA" Then
                    bpdutactionblock = "unassigned"
                End If
                bpduactionlog = dtr01.Item(6)
                If bpduactionlog = "UA" Then
                    bpduactionlog = "unassigned"
                End If
                edge = dtr01.Item(9)
                mode = dtr01.Item(10)
                If edge = "UA" Then
                    edge = "unassigned"
                End If
                If mode = "UA" Then
                    mode = "unassigned"
                End If
                rootport = dtr01.Item(11)
                If rootport = "UA" Then
                    rootport = "unassigned"
                End If
                If dtr01.Item(12) = 0 Then
                    priority = 128
                Else
                    priority = dtr01.Item(12)
                End If
                cost = dtr01.Item(8)
                If cost = 0 Then
                    cost = 19
                End If
                ' A True flag means the interface is disabled, so the block prints the bare word
                ' "disable" rather than a key = value line.
                If dtr01.Item(7) = True Then
                    intstatus = "disable"
                Else
                    intstatus = "enable"
                End If
            ElseIf dtr01.HasRows = False Then
                ' Same query with int_name set to "all". That row serves as the VLAN-wide default
                ' for any interface lacking its own row.
                Dim cmd1 As OleDbCommand = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name = ? and vlan_name=?", con)
                cmd1.Parameters.AddWithValue("@dev_name", system_device)
                cmd1.Parameters.AddWithValue("@int_name", j)
                cmd1.Parameters.AddWithValue("@vlan_name", vlanname)
                Dim dtrNext As OleDbDataReader = cmd1.ExecuteReader
                If dtrNext.HasRows = True Then
                    dtrNext.Read()
                    bpdutactionblock = dtrNext.Item(5)
                    If bpdutactionblock = "UA" Then
                        bpdutactionblock = "unassigned"
                    End If
                    bpduactionlog = dtrNext.Item(6)
                    If bpduactionlog = "UA" Then
                        bpduactionlog = "unassigned"
                    End If
                    edge = dtrNext.Item(9)
                    mode = dtrNext.Item(10)
                    If edge = "UA" Then
                        edge = "unassigned"
                    End If
                    If mode = "UA" Then
                        mode = "unassigned"
                    End If
                    rootport = dtrNext.Item(11)
                    If rootport = "UA" Then
                        rootport = "unassigned"
                    End If
                    If dtrNext.Item(12) = 0 Then
                        priority = 128
                    Else
                        priority = dtrNext.Item(12)
                    End If
                    cost = dtrNext.Item(8)
                    If cost = 0 Then
                        cost = 19
                    End If
                    If dtrNext.Item(7) = True Then
                        intstatus = "disable"
                    Else
                        intstatus = "enable"
                    End If
                Else
                    ' Used when neither an interface row nor an "all" row exists for this VLAN.
                    ' The values match those substituted for zero or "UA" above.
                    edge = "unassigned"
                    mode = "unassigned"
                    rootport = "unassigned"
                    priority = 128
                    intstatus = "enable"
                    cost = 19
                    bpdutactionblock = "unassigned"
                    bpduactionlog = "unassigned"
                End If
                dtrNext.Close()
            End If
            dtr01.Close()
            ' For an interface with no rows this appends "block =unassigned", "log = unassigned",
            ' "cost =19", "enable", edge, mode and no-root-port as "unassigned", and "priority =
            ' 128". These sit inside the interface and bpdu-timeout-action braces.
            intvlanret = intvlanret & Space(21) & " interface " & vstpintdet1 & "{" & vbCrLf & Space(25) & "bpdu-timeout-action{" & vbCrLf & Space(30) & "block =" & bpdutactionblock & vbCrLf & Space(30) & "log = " & bpduactionlog & vbCrLf &
           Space(25) & "}" & vbCrLf & Space(25) & "cost =" & cost & vbCrLf & Space(25) & intstatus & vbCrLf & Space(25) & "edge = " & edge & vbCrLf & Space(25) & "mode = " & mode & vbCrLf & Space(25) & "no-root-port = " & rootport & vbCrLf & Space(25) & "priority = " & priority & vbCrLf & Space(21) & "}" & vbCrLf
        End While
        dtr00.Close()

        functoret_vstpintdet = intvlanret

    End Function

    ''' <summary>
    ''' Builds interface blocks for every interface of the device using the same lookup order as the
    ''' VSTP case, without a VLAN. It then appends device-wide bridge settings from stp_details_pmt
    ''' and wraps everything in protocols and stp blocks.
    ''' </summary>
    Private Function functoret_stpprotocoldet() As String
        Dim bpriority As Long
        Dim pinterval As Integer
        Dim hpriority As Integer
        Dim fdelay As Integer
        Dim bstatus As String
        Dim intstr2 As String = ""
        Dim devnum As Integer
        Dim protointname As String
        Dim prootint As String = ""
        Dim portmode As String = ""
        Dim stpintedge As String = ""
        Dim cost As Long

        Dim j As String = "all"

        Dim cmd6 As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd6.Parameters.AddWithValue("@dev_name", system_device)
        Dim dtr As OleDbDataReader = cmd6.ExecuteReader
        dtr.Read()
        devnum = dtr.Item("dev_num")
        dtr.Close()
        Dim cmd2 As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=?", con)
        cmd2.Parameters.AddWithValue("@dev_num", devnum)
        dtr = cmd2.ExecuteReader
        Dim dtr0 As OleDbDataReader
        While dtr.Read
            protointname = dtr.Item(0)
            Dim cmd As OleDbCommand = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name=?", con)
            cmd.Parameters.AddWithValue("@dev_name", system_device)
            cmd.Parameters.AddWithValue("@int_name", protointname)
            dtr0 = cmd.ExecuteReader
            If dtr0.HasRows = True Then
                dtr0.Read()
                ' Columns: 1 edge, 2 mode, 3 no-root-port flag, 4 the value printed as priority.
                ' It is held in cost, and zero becomes 128.
                stpintedge = dtr0.Item(1)
                portmode = dtr0.Item(2)
                If stpintedge = "UA" Then
                    stpintedge = "unassigned"
                End If
                If portmode = "UA" Then
                    portmode = "unassigned"
                End If
                ' The flag column prints as either "no-root-port" or "unassigned", never as a
                ' true/false value.
                If dtr0.Item(3) = True Then
                    prootint = "no-root-port"
                Else
                    prootint = "unassigned"
                End If
                If dtr0.Item(4) = 0 Then
                    cost = 128
                Else
                    cost = dtr0.Item(4)
                End If
            ElseIf dtr0.HasRows = False Then
                ' Falls back to a row with int_name "all", which applies to every interface
                ' without its own stp_interfacedet_pmt row.
                Dim cmd1 As OleDbCommand = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name = ?", con)
                cmd1.Parameters.AddWithValue("@dev_name", system_device)
                cmd1.Parameters.AddWithValue("@int_name", j)
                Dim dtr1 As OleDbDataReader = cmd1.ExecuteReader
                If dtr1.HasRows = True Then
                    dtr1.Read()
                    stpintedge = dtr1.Item(1)
                    portmode = dtr1.Item(2)
                    If stpintedge = "UA" Then
                        stpintedge = "unassigned"
                    End If
                    If portmode = "UA" Then
                        portmode = "unassigned"
                    End If
                    If dtr1.Item(3) = True Then
                        prootint = "no-root-port"
                    Else
                        prootint = "unassigned"
                    End If
                    If dtr1.Item(4) = 0 Then
                        cost = 128
                    Else
                        cost = dtr1.Item(4)
                    End If

                Else
                    stpintedge = "unassigned"
                    portmode = "unassigned"
                    prootint = "unassigned"
                    cost = 128
                End If
                dtr1.Close()

            End If

            dtr0.Close()
            ' Builds the interface text while the outer interface reader is still open. For an
            ' interface with no rows it yields edge, mode and no-root-port as "unassigned" and
            ' "priority = 128".
            intstr2 = intstr2 & Space(15) & " interface " & protointname & "{" & vbCrLf & Space(20) & "edge = " & stpintedge & vbCrLf &
            Space(20) & "mode = " & portmode & vbCrLf & Space(20) & "no-root-port = " & prootint & vbCrLf &
            Space(20) & "priority = " & cost & vbCrLf & Space(15) & "}" & vbCrLf

        End While

        dtr.Close()
        ' Matched on device name only, and only the first row is used. Columns: 2 hello-time, 3
        ' forward-delay, 4 max-age (held in hpriority), 5 bridge-priority, 7 disabled flag.
        Dim cmd4 As OleDbCommand = New OleDbCommand("select * from stp_details_pmt where dev_name=?", con)
        cmd4.Parameters.AddWithValue("@dev_name", system_device)
        dtr = cmd4.ExecuteReader
        If dtr.HasRows = True Then
            dtr.Read()
            bpriority = dtr.Item(5)
            pinterval = dtr.Item(2)
            If pinterval = 0 Then
                pinterval = 2
            End If
            fdelay = dtr.Item(3)
            If fdelay = 0 Then
                fdelay = 15
            End If
            hpriority = dtr.Item(4)
            If hpriority = 0 Then
                hpriority = 20
            End If
            ' The late-bound column 7 is used directly as the condition. A True value prints
            ' stp-status as "disable".
            If dtr.Item(7) Then
                bstatus = "disable"
            Else
                bstatus = "enable"
            End If

        Else
            ' Without a settings row the bridge uses priority 32768, hello-time 2, forward-delay
            ' 15 and max-age 20, with STP enabled.
            bpriority = 32768
            pinterval = 2
            bstatus = "enable"
            fdelay = 15
            hpriority = 20

        End If
        dtr.Close()


        ' Device-wide lines come first, then every interface block collected in intstr2, then the
        ' closing braces of stp and protocols.
        functoret_stpprotocoldet = "      protocols{" & vbCrLf & Space(10) & " stp{" & vbCrLf & Space(15) & "bridge-priority = " & bpriority & vbCrLf & Space(15) & "stp-status = " & bstatus & vbCrLf & Space(15) & "forward-delay = " & fdelay & vbCrLf & _
        Space(15) & "hello-time = " & pinterval & vbCrLf & Space(15) & "max-age = " & hpriority & vbCrLf & intstr2 & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

    End Function

End Class
