' Renders a simulated switch configuration as text by reading a template file and splicing in
' VLAN, spanning-tree, VSTP and PoE sections built from database tables. The entry function scans
' the template for the block of the current device (system_device) and turns its Begin/End markers
' into braces. When that block closes, it appends the sections returned by the helper functions.
' Each helper first resolves the device number from dev_names and then queries per-device tables
' through the shared module Connection, which has to be open. Results build up in the module-level
' cmd_status, and the PoE helper also overwrites the module-level guard_band and poemanage.
#Region "Imports"
Imports System
Imports System.Data.OleDb
#End Region

Partial Module modsim
#Region "QFO Commands Declaration"
#End Region
#Region "Ports and Protocols"
#End Region
#Region "Inter face Commands"

    ''' <summary>
    ''' Returns an empty string when no template line matches the device, because cmd_status is
    ''' cleared first and nothing else is appended.
    ''' </summary>
    Function functoret_switchshowconfdet() As String
        Dim FileName, filess As String
        Dim m As Integer
        Dim line, vlanconf, stpproconf, vstpconf, poeconf As String
        ' cmd_status is module-level and is only ever appended to below, so it has to be cleared
        ' or output from an earlier call would carry over.
        cmd_status = ""
        vlanconf = ""
        stpproconf = ""
        vstpconf = ""
        poeconf = ""
        ' FreeFile supplies an unused file number, so this handle does not collide with other open
        ' FileOpen handles.
        m = FreeFile()
        FileName = App_path() & "\jconfig_pmt.jcf"
        FileOpen(m, FileName, OpenMode.Input)
        Do While Not EOF(m)
            line = LineInput(m)
            ' Only a line that equals "Begin " plus the device name exactly starts capture, with
            ' no trimming or case folding. Blocks for other devices are read and skipped.
            If line = "Begin " & system_device Then
                ' Chr(34) is a double quote and Chr(59) a semicolon, so the header line carries
                ' the fixed version string in quotes followed by a semicolon.
                cmd_status = "version " & Chr(34) & "9.6I0" & Chr(34) & Chr(59)
                cmd_status = cmd_status & vbCrLf & "global {"

                ' The inner loop keeps consuming lines from the same file until the first line
                ' that is exactly "End". Nested Begin/End lines inside the block are rewritten,
                ' not treated as the close.
                Do While Not EOF(m)
                    line = LineInput(m)
                    ' The exact match separates the device block's own close from indented nested
                    ' "End" lines. Those fall through to the InStr branch below.
                    If line = "End" Then
                        line = Replace(line, "End", "}", 1, -1, CompareMethod.Text)
                        vlanconf = functo_retvlanconfdet()
                        stpproconf = functoret_stpprotocoldet()
                        vstpconf = functoret_vstpdet()
                        poeconf = functoret_poedet()
                        ' Fixed section order: VLANs, spanning-tree protocols, VSTP, PoE, then the
                        ' closing brace. A helper that returns Nothing (PoE on other models) adds
                        ' only an empty line.
                        line = vlanconf & vbCrLf & stpproconf & vbCrLf & vstpconf & vbCrLf & poeconf & vbCrLf & line
                        cmd_status = cmd_status & vbCrLf & line
                        Exit Do
                    ElseIf InStr(line, "Begin", CompareMethod.Binary) Then
                        line = Replace(line, "Begin", "", 1, -1, CompareMethod.Text)
                        line = line & "{"
                        ' VLAN interface units are placed just before the me0 block opens, and
                        ' only if at least one exists.
                        If Trim(line) = "me0{" Then
                            vlanconf = functo_retvlanintdet()
                            If vlanconf <> "" Then
                                line = vlanconf & vbCrLf & line
                            End If
                        End If
                        cmd_status = cmd_status & vbCrLf & line
                    ElseIf InStr(line, "End", CompareMethod.Binary) Then
                        line = Replace(line, "End", "}", 1, -1, CompareMethod.Text)
                        cmd_status = cmd_status & vbCrLf & line
                    Else
                        cmd_status = cmd_status & vbCrLf & line
                    End If
                Loop
            End If
        Loop
        ' The file is closed only after both loops finish, so an exception while reading leaves
        ' handle m open.
        FileClose(m)
        functoret_switchshowconfdet = cmd_status
    End Function
    ''' <summary>
    ''' Builds one indented vlan/unit/family inet block per logical interface of the current device.
    ''' It returns an empty string when there are none.
    ''' </summary>
    Private Function functo_retvlanintdet() As String
        Dim vlanintdet As String = ""
        Dim devnum As Integer
        Dim vlaninfcmd As OleDbCommand
        Dim vlaninfrd As OleDbDataReader
        ' LIKE with a parameter has no wildcards added, so it acts as an equality match unless the
        ' stored name contains them. The result of Read is not checked, so a device missing from
        ' dev_names makes the Item access below throw.
        vlaninfcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        vlaninfcmd.Parameters.AddWithValue("@dev_name", system_device)
        vlaninfrd = vlaninfcmd.ExecuteReader
        vlaninfrd.Read()
        devnum = vlaninfrd.Item("dev_num")
        vlaninfrd.Close()
        ' Rows with logical interface number 0 are excluded, so only non-zero units are listed.
        ' devnum is concatenated into the SQL as an integer.
        vlaninfcmd = New OleDbCommand("select logical_interface_number,address from vlan_details_pmt where dev_ref=" & devnum & " and logical_interface_number<>0", Connection)
        vlaninfrd = vlaninfcmd.ExecuteReader
        Do While vlaninfrd.Read()
            vlanintdet = vlanintdet & "           vlan{" & vbCrLf & Space(15) & " unit " & vlaninfrd.Item(0) & "{" & vbCrLf & Space(20) & " family inet{" & vbCrLf & Space(25) & "address = " & vlaninfrd.Item(1) & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf
        Loop
        vlaninfrd.Close()
        Return vlanintdet
    End Function
    ''' <summary>
    ''' Produces the PoE section: one interface block per row in poe_intdetails_pmt, plus
    ''' device-wide guard band and management settings. Only three listed models get a section; any
    ''' other returns Nothing.
    ''' </summary>
    Private Function functoret_poedet() As String
        Dim poeintdet, poeconf As String

        Dim tmp_guardband As Integer
        Dim tmp_poemanage As Object
        poeintdet = ""
        Dim devnum As Integer
        Dim policyname As String
        Dim priority As String
        Dim PoeIntCmd As OleDbCommand
        Dim PoeIntRd As OleDbDataReader
        Dim guardbnd As String = ""

        PoeIntCmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        PoeIntCmd.Parameters.AddWithValue("@dev_name", system_device)
        PoeIntRd = PoeIntCmd.ExecuteReader
        PoeIntRd.Read()
        devnum = PoeIntRd.Item("dev_num")
        PoeIntRd.Close()

        PoeIntCmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & devnum, Connection)
        PoeIntRd = PoeIntCmd.ExecuteReader
        Do While PoeIntRd.Read()
            ' Column 3 holds the priority text, and the placeholder "UA" is rendered as "low".
            priority = PoeIntRd.Item(3)

            If priority = "UA" Then
                priority = "low"
            End If

            ' Column 1 is a boolean status. True becomes "enable" and anything else "disable".
            If PoeIntRd.Item(1) = True Then
                policyname = "enable"
            Else
                policyname = "disable"
            End If

            poeintdet = poeintdet & Space(10) & " interface " & PoeIntRd.Item(0) & "{" & vbCrLf & Space(15) & "int_status = " & policyname & vbCrLf & Space(15) & "maximum-power = " & PoeIntRd.Item(2) & vbCrLf & Space(15) & "priority = " & priority & vbCrLf & Space(10) & "}" & vbCrLf
        Loop
        PoeIntRd.Close()
        PoeIntCmd = New OleDbCommand("select * from poe_details_pmt where dev_ref=" & devnum, Connection)
        PoeIntRd = PoeIntCmd.ExecuteReader
        ' Only the first row of poe_details_pmt is used. With no row, guard_band and poemanage
        ' keep whatever module values they already had.
        If PoeIntRd.HasRows = True Then
            PoeIntRd.Read()
            ' A null guard band is stored as 0 so that the Integer conversion below cannot fail on
            ' DBNull.
            guard_band = IIf(IsDBNull(PoeIntRd.Item(0)), 0, PoeIntRd.Item(0))
            poemanage = PoeIntRd.Item(1)
        End If


        tmp_guardband = guard_band
        tmp_poemanage = poemanage
        ' An empty management mode is shown as "class".
        If tmp_poemanage = "" Then
            tmp_poemanage = "class"
        End If

        ' Both branches yield the numeric text. guardbnd is a String, so 0 becomes "0" and 5
        ' becomes "5".
        If tmp_guardband = 0 Then
            guardbnd = 0
        Else
            guardbnd = tmp_guardband
        End If
        ' Device categories are matched as exact strings, so any other model, or different casing,
        ' skips the PoE section.
        If device_cat = "EX2200-24P-4G" Or device_cat = "EX3200-24P" Or device_cat = "EX3200-24T" Then

            poeconf = "      poe{" & vbCrLf & Space(10) & "guard-band = " & guardbnd & vbCrLf & Space(10) & "management = " & tmp_poemanage & vbCrLf & poeintdet & vbCrLf & Space(5) & "}"
            Return poeconf
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the protocols/vstp section with one vlan block per vstp_details_pmt row. Each block
    ''' has its own interface sub-blocks from functoret_vstpintdet. The wrapper is always emitted,
    ''' so no rows gives an empty vstp block.
    ''' </summary>
    Private Function functoret_vstpdet() As String
        Dim vstpintconf As String
        Dim vstpConf2 As String
        Dim devnum As Integer
        Dim vstpinfconf As String
        Dim vstpcmd As OleDbCommand
        vstpinfconf = ""

        Dim vstpbbrd As OleDbDataReader
        Dim tmp_vstp_hellotime As Integer
        Dim tmp_vstp_forwarddelay As Integer
        Dim tmp_vstp_maxage As Integer
        vstpcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        vstpcmd.Parameters.AddWithValue("@dev_name", system_device)
        vstpbbrd = vstpcmd.ExecuteReader
        vstpbbrd.Read()
        devnum = vstpbbrd.Item("dev_num")
        vstpbbrd.Close()

        ' Rows are filtered by both the resolved device number and the device name.
        vstpcmd = New OleDbCommand("select * from vstp_details_pmt where dev_num=" & devnum & " and dev_name=?", Connection)
        vstpcmd.Parameters.AddWithValue("@dev_name", system_device)
        vstpbbrd = vstpcmd.ExecuteReader
        Do While vstpbbrd.Read()
            ' Column layout used here: 3 is the VLAN name, 4 the bridge priority, 5 the hello
            ' time, 6 the forward delay and 7 the max age.
            tmp_vstp_forwarddelay = vstpbbrd.Item(6)
            tmp_vstp_hellotime = vstpbbrd.Item(5)
            tmp_vstp_maxage = vstpbbrd.Item(7)
            ' A zero timer means unset and is replaced with 2, 15 and 20 respectively. For
            ' example, hello 0, forward 0, max-age 30 prints hello-time = 2, forward-delay = 15,
            ' max-age = 30.
            If tmp_vstp_hellotime = 0 Then
                tmp_vstp_hellotime = 2
            End If
            If tmp_vstp_forwarddelay = 0 Then
                tmp_vstp_forwarddelay = 15
            End If
            If tmp_vstp_maxage = 0 Then
                tmp_vstp_maxage = 20
            End If
            ' The interface lookup runs while this reader is still open on the same Connection.
            vstpintconf = functoret_vstpintdet(vstpbbrd.Item(3), devnum)
            vstpinfconf = vstpinfconf & Space(16) & "vlan " & vstpbbrd.Item(3) & "{" & vbCrLf & Space(20) & "bridge-priority = " & vstpbbrd.Item(4) & vbCrLf & Space(20) & "forward-delay = " & tmp_vstp_forwarddelay & vbCrLf & Space(20) & "hello-time = " & tmp_vstp_hellotime & vbCrLf & Space(20) & "max-age = " & tmp_vstp_maxage & vbCrLf & vstpintconf & vbCrLf & Space(16) & "}" & vbCrLf
        Loop
        vstpbbrd.Close()
        vstpConf2 = Space(6) & "protocols{" & vbCrLf & Space(11) & "vstp{" & vbCrLf & vstpinfconf & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        Return vstpConf2
    End Function

    ''' <summary>
    ''' For every interface of the device, it looks for VSTP settings specific to that interface and
    ''' VLAN. If none exist, it falls back to the row whose int_name is "all". If neither exists,
    ''' fixed defaults are used. Each branch assigns all eight printed values, so nothing carries
    ''' over between interfaces.
    ''' </summary>
    Private Function functoret_vstpintdet(ByVal vlanname As String, ByVal intdevnum As Integer) As String
        Dim vstpinfconf, vstpEdge, vstpIntMode, vstpRootPort As String
        Dim vstpcmd As OleDbCommand
        Dim vstpbbrd As OleDbDataReader
        Dim intname As String
        Dim defaultint As String
        vstpinfconf = ""
        vstpEdge = ""
        vstpIntMode = ""
        vstpRootPort = ""
        Dim vstpcost As Integer
        Dim vstpenable As String = ""
        Dim tmp_vstpBlockTimeOut As String = ""
        Dim tmp_vstpLogTimeOut As String = ""
        Dim priority As Long
        defaultint = "all"
        ' Every interface listed for the device gets a block, whether or not it has VSTP settings
        ' of its own.
        vstpcmd = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & intdevnum, Connection)
        vstpbbrd = vstpcmd.ExecuteReader
        Do While vstpbbrd.Read()
            intname = vstpbbrd.Item(0)
            vstpcmd = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name=? and vlan_name=?", Connection)
            vstpcmd.Parameters.AddWithValue("@dev_name", system_device)
            vstpcmd.Parameters.AddWithValue("@int_name", intname)
            vstpcmd.Parameters.AddWithValue("@vlan_name", vlanname)
            Dim vstpibbrd As OleDbDataReader = vstpcmd.ExecuteReader
            If vstpibbrd.HasRows = True Then
                vstpibbrd.Read()
                ' Column layout: 5 is block timeout, 6 log timeout, 7 a disable flag, 8 cost, 9
                ' edge, 10 mode, 11 no-root-port and 12 priority. Any "UA" text is printed as
                ' "unassigned".
                tmp_vstpBlockTimeOut = vstpibbrd.Item(5)
                If tmp_vstpBlockTimeOut = "UA" Then
                    tmp_vstpBlockTimeOut = "unassigned"
                End If
                tmp_vstpLogTimeOut = vstpibbrd.Item(6)
                If tmp_vstpLogTimeOut = "UA" Then
                    tmp_vstpLogTimeOut = "unassigned"
                End If
                vstpEdge = vstpibbrd.Item(9)
                vstpIntMode = vstpibbrd.Item(10)
                If vstpEdge = "UA" Then
                    vstpEdge = "unassigned"
                End If
                If vstpIntMode = "UA" Then
                    vstpIntMode = "unassigned"
                End If
                vstpRootPort = vstpibbrd.Item(11)
                If vstpRootPort = "UA" Then
                    vstpRootPort = "unassigned"
                End If
                ' A zero port priority becomes 128 and a zero cost becomes 19, the same values the
                ' no-row branch uses.
                If vstpibbrd.Item(12) = 0 Then
                    priority = 128
                Else
                    priority = vstpibbrd.Item(12)
                End If
                vstpcost = vstpibbrd.Item(8)
                If vstpcost = 0 Then
                    vstpcost = 19
                End If
                ' The flag is inverted: True in column 7 prints "disable", and False prints
                ' "enable".
                If vstpibbrd.Item(7) = True Then
                    vstpenable = "disable"
                Else
                    vstpenable = "enable"
                End If
            ElseIf vstpibbrd.HasRows = False Then
                vstpcmd = New OleDbCommand("select * from vstp_interfacedet_pmt where dev_name=? and int_name = ? and vlan_name=?", Connection)
                vstpcmd.Parameters.AddWithValue("@dev_name", system_device)
                vstpcmd.Parameters.AddWithValue("@int_name", defaultint)
                vstpcmd.Parameters.AddWithValue("@vlan_name", vlanname)
                Dim vstpibrd As OleDbDataReader = vstpcmd.ExecuteReader
                If vstpibrd.HasRows = True Then
                    vstpibrd.Read()
                    tmp_vstpBlockTimeOut = vstpibrd.Item(5)
                    If tmp_vstpBlockTimeOut = "UA" Then
                        tmp_vstpBlockTimeOut = "unassigned"
                    End If
                    tmp_vstpLogTimeOut = vstpibrd.Item(6)
                    If tmp_vstpLogTimeOut = "UA" Then
                        tmp_vstpLogTimeOut = "unassigned"
                    End If
                    vstpEdge = vstpibrd.Item(9)
                    vstpIntMode = vstpibrd.Item(10)
                    If vstpEdge = "UA" Then
                        vstpEdge = "unassigned"
                    End If
                    If vstpIntMode = "UA" Then
                        vstpIntMode = "unassigned"
                    End If
                    vstpRootPort = vstpibrd.Item(11)
                    If vstpRootPort = "UA" Then
                        vstpRootPort = "unassigned"
                    End If
                    If vstpibrd.Item(12) = 0 Then
                        priority = 128
                    Else
                        priority = vstpibrd.Item(12)
                    End If
                    vstpcost = vstpibrd.Item(8)
                    If vstpcost = 0 Then
                        vstpcost = 19
                    End If
                    If vstpibrd.Item(7) = True Then
                        vstpenable = "disable"
                    Else
                        vstpenable = "enable"
                    End If
                Else
                    ' Defaults for an interface with neither its own row nor an "all" row.
                    vstpEdge = "unassigned"
                    vstpIntMode = "unassigned"
                    vstpRootPort = "unassigned"
                    priority = 128
                    vstpenable = "enable"
                    vstpcost = 19
                    tmp_vstpBlockTimeOut = "unassigned"
                    tmp_vstpLogTimeOut = "unassigned"
                End If
                vstpibrd.Close()
            End If
            vstpibbrd.Close()
            ' The block is built after both inner readers are closed, from whichever branch set
            ' the values. The lines "block =" and "cost =" have no space after the equals sign.
            vstpinfconf = vstpinfconf & Space(21) & " interface " & intname & "{" & vbCrLf & _
                              Space(25) & "bpdu-timeout-action{" & vbCrLf & _
                              Space(30) & "block =" & tmp_vstpBlockTimeOut & vbCrLf & _
                              Space(30) & "log = " & tmp_vstpLogTimeOut & vbCrLf & _
                              Space(25) & "}" & vbCrLf & _
                              Space(25) & "cost =" & vstpcost & vbCrLf & _
                              Space(25) & vstpenable & vbCrLf & _
                              Space(25) & "edge = " & vstpEdge & vbCrLf & _
                              Space(25) & "mode = " & vstpIntMode & vbCrLf & _
                              Space(25) & "no-root-port = " & vstpRootPort & vbCrLf & _
                             Space(25) & "priority = " & priority & vbCrLf & _
                              Space(21) & "}" & vbCrLf
        Loop
        vstpbbrd.Close()
        Return vstpinfconf
    End Function
    ''' <summary>
    ''' Builds Policy-statement blocks, one per row of from_matchconditions_pmt for the device.
    ''' Column 1 is the policy name, 2 the term and 3 the protocol.
    ''' </summary>
    Private Function fetch_policyoptionsdet() As String
        Dim policyoptionsdet As String = ""
        Dim pmtdetails As String = ""
        Dim devnum As Integer
        Dim policymatchcmd, policythenactcmd As OleDbCommand
        Dim policymatchrd, policythenactrd As OleDbDataReader
        policymatchcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        policymatchcmd.Parameters.AddWithValue("@dev_name", system_device)
        policymatchrd = policymatchcmd.ExecuteReader
        ' As with the other helpers, a missing device row makes the dev_num read throw.
        policymatchrd.Read()

        devnum = policymatchrd.Item("dev_num")
        policymatchrd.Close()
        policymatchcmd = New OleDbCommand("select * from from_matchconditions_pmt where dev_num=" & devnum, Connection)
        policymatchrd = policymatchcmd.ExecuteReader
        Do While policymatchrd.Read()
            ' Only the first then_actions_pmt row for the policy is used, and its column 3 is
            ' printed verbatim inside then{ }.
            policythenactcmd = New OleDbCommand("select * from then_actions_pmt where dev_num=" & devnum & " and policy_name=?", Connection)
            policythenactcmd.Parameters.AddWithValue("@policy_name", policymatchrd.Item(1))
            policythenactrd = policythenactcmd.ExecuteReader
            ' Reset for each policy, so a policy without actions gets no then block rather than
            ' the previous policy's block.
            pmtdetails = ""
            If policythenactrd.HasRows = True Then
                policythenactrd.Read()
                pmtdetails = Space(20) & "then{" & vbCrLf & Space(25) & policythenactrd.Item(3) & vbCrLf & Space(20) & "}"
            End If
            policythenactrd.Close()
            ' Each entry starts with a line break, so the result begins with an empty line when it
            ' is not empty.
            policyoptionsdet = policyoptionsdet & vbCrLf & Space(10) & "Policy-statement " & policymatchrd.Item(1) & "{" & vbCrLf & Space(15) & "term " & policymatchrd.Item(2) & "{" & vbCrLf & Space(20) & "from{" & vbCrLf & Space(25) & "protocol " & policymatchrd.Item(3) & vbCrLf & Space(20) & "}" & vbCrLf & pmtdetails & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
        Loop
        policymatchrd.Close()

        Return policyoptionsdet

    End Function
#End Region

End Module
