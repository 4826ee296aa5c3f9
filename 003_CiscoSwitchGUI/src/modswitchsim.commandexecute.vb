' Interprets a typed switch command against OLE DB command tables and applies its effect to the
' shared simulator state. multicmdlevelcheck2 is the entry point: it clears the matched words and
' tblind slots, escapes and normalises query_rec, and handles a "do" prefix in configuration
' modes. It then passes the words to the first-level checkers and, for a complete unambiguous
' match, to procto_checkthecomandtyped. ApplyMatchedCommand looks up query_rec for the current
' prompt and device, updates prompt, response and rcommand, and forwards up to four parameters to
' add_int_details or ConfigureDevice, resolving rows flagged incomplete through
' checkcondfor_incompcommand. All state passes through the module's public fields, and Connection
' must be open before any query runs.
Imports System.Data.OleDb

Module modswitchsim

    ''' <summary>
    ''' Shared by every query in the module; ExecuteReader needs it open.
    ''' </summary>
    Public Connection As OleDbConnection
    Public response As String
    Public query_rec As String
    ''' <summary>
    ''' Both a lookup filter (the current mode, such as "(config-if)#") and an output: a matched row
    ''' overwrites it with the mode the command leads to.
    ''' </summary>
    Public prompt As String
    ''' <summary>
    ''' Matched against the ref column so rows are chosen per device; when it equals 2,
    ''' interface-mode parameters go to ConfigureDevice instead of add_int_details.
    ''' </summary>
    Public dev_used_ind As Integer
    Public rcommand As String
    Public AmbiguousCommand As Boolean
    Public CommandFound As Boolean
    Public cmdstatus As Boolean
    ''' <summary>
    ''' Set when a matched row is flagged incomplete and cleared once the follow-up row in
    ''' tblsublabcmds1 is found.
    ''' </summary>
    Public incompcmd As Boolean
    Public interface_type As String
    ''' <summary>
    ''' Reset to "nill" whenever the resulting prompt is neither interface nor line configuration.
    ''' </summary>
    Public ifacetype As String
    Dim rval As Integer
    Dim cmdtypedsplit() As String

    Private Sub ApplyMatchedCommand()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim incmd_ind As Integer
        incmd_ind = 0
        Dim prt As String
        prt = ""
        Dim last_cmd As String
        last_cmd = "end_cmd"
        Dim cmdparams_no, ct, j As Integer
        Dim params() As String
        ct = 0
        j = 0

        ' query_rec is passed to LIKE, so any wildcard characters it holds widen the match; only
        ' the first returned row is used.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?", Connection)
        cmd.Parameters.AddWithValue("@command", query_rec)
        cmd.Parameters.AddWithValue("@commandprompt", prompt)
        cmd.Parameters.AddWithValue("@ref", dev_used_ind)
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' Kept so checkcondfor_incompcommand can still use the command text after this reader
            ' is closed.
            CommandWords(0) = rdr(3)
            If rdr(13) = True Then
                incompcmd = True
                incmd_ind = rdr(0)
                ' Closed before the nested lookup so no reader stays open on the shared Connection
                ' while the next command runs.
                rdr.Close()
                checkcondfor_incompcommand(last_cmd, incmd_ind)
                Exit Sub
            Else
                If rdr(5) = True Then
                    cmdstatus = True
                    prompt = rdr(4)
                    response = rdr(14)
                    rcommand = rdr(3)
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                        ifacetype = "nill"
                    End If
                    If rdr(6) Then
                        prt = rdr(3)
                        cmdparams_no = rdr(9)
                        ReDim params(cmdparams_no - 1)
                        ct = 10
                        j = 0
                        ' Columns 10 to 12 supply the first three parameters and column 7 the
                        ' fourth, after which the loop stops. For cmdparams_no = 4: params(0..2) =
                        ' rdr(10..12), then ct = 13 > 12 gives params(3) = rdr(7). A count of 0
                        ' leaves params empty.
                        For i = 0 To cmdparams_no - 1
                            If ct > 12 Then
                                params(j) = rdr(7)
                                Exit For
                            Else
                                params(j) = rdr(ct)
                                j += 1
                                ct += 1
                            End If
                        Next i
                        ' Interface and subinterface modes record the parameters as interface
                        ' details, except on device 2; every other case configures the device
                        ' itself.
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(params, prt)
                        Else
                            ConfigureDevice(params, prt)
                        End If

                    End If
                End If
            End If
        End If
        rdr.Close()
    End Sub
    Private Sub checkcondfor_incompcommand(ByVal last_cmd As String, ByVal cmdind As Integer)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        ' Finds the terminating row (last_cmd, "end_cmd" from ApplyMatchedCommand) whose ref is
        ' the incomplete row's tbl_index on the same device.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ?" _
                             & " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like ? and tblsublabcmds.ref = ?) ", Connection)
        cmd.Parameters.AddWithValue("@command", last_cmd)
        cmd.Parameters.AddWithValue("@tbl_index", CStr(cmdind))
        cmd.Parameters.AddWithValue("@ref", dev_used_ind)
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            incompcmd = False
            If rdr(2) = True Then
                Dim cmdparams_no As Integer
                Dim params() As String
                Dim ct As Integer
                Dim j As Integer
                Dim prt As String
                cmdparams_no = rdr(3)
                ReDim params(cmdparams_no - 1)
                ct = 4
                j = 0
                ' Same layout as in ApplyMatchedCommand but shifted: count in column 3, parameters
                ' in columns 4 to 6, and a fourth from column 11.
                For i = 0 To cmdparams_no - 1
                    If ct > 6 Then
                        params(j) = rdr(11)
                        Exit For
                    Else
                        params(j) = rdr(ct)
                        j += 1
                        ct += 1
                    End If
                Next i
                ' The part name is the first word stored by ApplyMatchedCommand before it closed
                ' its reader.
                prt = CommandWords(0)
                prt = CommandWords(0)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(params, prt)
                Else
                    ConfigureDevice(params, prt)
                End If
            End If
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                ifacetype = "nill"
            End If
        End If
        rdr.Close()
    End Sub
    Public Sub multicmdlevelcheck2()
        Dim due_level As String
        Dim system_level As String
        Dim level_to_check As String
        Dim response_len As Integer
        Dim i As Integer
        Dim intty As String
        due_level = ""
        intty = ""
        level_to_check = ""
        system_level = ""
        Dim ifacetyp As String
        ifacetyp = ""
        ' Clears results of the previous command so stale words and tblind entries cannot carry
        ' into this one.
        rval = 0
        For i = 0 To UBound(CommandWords)
            CommandWords(i) = ""
        Next i
        For i = 0 To 9
            tblind(i) = 0
        Next i


        AmbiguousCommand = False
        ' Doubling single quotes escapes them for SQL text; "[" is also replaced by two quotes.
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")
        system_level = prompt
        ' Split with no delimiter cuts at single spaces, so repeated spaces produce empty words
        ' that still count in UBound; an empty query_rec gives one empty word.
        cmdtypedsplit = Split(query_rec)
        intty = cmdtypedsplit(0)
        ' A "do" prefix is only special outside the "#" and ">" prompts; the remaining command is
        ' then checked at the "#" level.
        If cmdtypedsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then
            due_level = cmdtypedsplit(0)
            query_rec = condtocheck_docommand(query_rec)
            ' Entering configuration or VLAN database mode is refused through "do", reported as
            ' found and successful with a refusal message.
            If query_rec = "configure terminal" Or InStr(query_rec, "configure t") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            ElseIf query_rec = "vlan database" Or InStr(query_rec, "vlan d") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            Else
                level_to_check = "#"
            End If
        End If
        query_rec = functoret_interfacecombination(query_rec)
        cmdtypedsplit = Split(query_rec)

        ' UBound is the word count minus one, so 0 means a single word.
        response_len = UBound(cmdtypedsplit)

        If response_len = 0 Then
            condtocheck_docommandinfirstlevel()
        Else
            intty = cmdtypedsplit(0)
            checkthecommand_infirstlevel(intty, level_to_check, due_level)
            If CommandFound = True And incompcmd = False And AmbiguousCommand = False Then
                Dim rscmds As String
                rscmds = ""
                rscmds = CommandWords(0)
                ' Every slot is appended with a leading space, including empty ones, so unused
                ' slots leave trailing spaces in rscmds.
                For i = 1 To UBound(CommandWords)
                    rscmds = rscmds + " " + CommandWords(i)
                Next i
                'now only command is fully check interface type is given
                Dim res As Integer
                ' The "/" segment holding the type is kept, minus its last character: the first
                ' one, or the second after "WAN Slot". For example, "serial0/1" and "WAN Slot
                ' 0/serial1" give "serial". Without a slash, only the last character is dropped.
                res = InStr(interface_type, "/")
                If res = 0 And interface_type <> "" Then
                    ifacetyp = Left(interface_type, Len(interface_type) - 1)
                ElseIf interface_type <> "" Then
                    Dim devstr() As String
                    devstr = Split(interface_type, "/")
                    If InStr(devstr(0), "WAN Slot") = 1 Then
                        ifacetyp = Left(devstr(1), Len(devstr(1)) - 1)
                    Else
                        ifacetyp = Left(devstr(0), Len(devstr(0)) - 1)
                    End If
                End If
                procto_checkthecomandtyped(ifacetyp, rscmds)
            End If
            ' A "do" command must not change the mode, so the prompt saved before the lookup is
            ' restored even if a matched row overwrote it.
            If due_level = "do" Then
                prompt = system_level
            End If
        End If
    End Sub


End Module
