' Matches the eighth, ninth and tenth words of a typed command against the tables tblsublabcmds7,
' tblsublabcmds8 and tblsublabcmds9, and writes interface settings into the int_det table. Each
' level table is reached by a nested IN query whose ref links climb back through every earlier
' table to the device's root row (ref = dev_used_ind). A level can therefore only run after
' tblind(0) to tblind(n-1) hold the rows matched by the earlier levels. The level routines share
' module state: tblind and CommandWords receive the matched row index and stored word, cmd_left
' receives the word to show or an ambiguity message, and rval is zeroed. The eighth level can call
' the ninth and the ninth the tenth, depending on a row flag and cmdlvl; add_int_details picks
' updates from the prompt and command words, and the int_det helpers below test CommandWords
' themselves before writing the columns named in routvbles.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Resolves one typed word against tblsublabcmds7 by counting prefix matches. Zero matches fall
    ''' back to placeholder rows checked by syntaxtblecheck. Two or more report an ambiguous
    ''' command. Exactly one match records the row and either descends or sets cmd_left.
    ''' </summary>
    Private Sub check_commandin_eigthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim hyphen1 As String
        ' hyphen1 keeps the word as typed, without the trailing wildcard, because that raw text is
        ' what syntaxtblecheck receives in the fallback loop.
        hyphen1 = cmdtyped
        Dim wildmtchcmd As String
        ' LIKE '<%' selects rows whose command text begins with "<", which is the candidate set
        ' tried when no stored word starts with the typed text.
        wildmtchcmd = "<%"
        ' Appending % turns the lookup into a prefix match, so an abbreviation such as "enc"
        ' becomes "enc%" and matches every stored command beginning with "enc".
        cmdtyped = cmdtyped & "%"
        Dim scmdind As Integer
        Dim cmmd1 As String
        scmdind = 0
        Dim testcmd3 As OleDbCommand
        Dim cmdfnd2 As OleDbDataReader

        ' Each nested IN narrows by ref to the single row already chosen at levels 0 to 6, so only
        ' children of the matched path count. The ? is bound by position, not by the "@command"
        ' name.
        testcmd3 = New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) ", Connection)
        testcmd3.Parameters.AddWithValue("@command", cmdtyped)
        cmdfnd2 = testcmd3.ExecuteReader
        ' This first reader is used only to count matches; the row values are read again by a
        ' later query.
        While cmdfnd2.Read
            scmdind = scmdind + 1
        End While
        ' The reader is closed before the same Connection runs another command.
        cmdfnd2.Close()

        ' No stored word starts with the typed text, so the word is tried as a value for a
        ' placeholder entry at this level.
        If scmdind = 0 Then


            ' cmd_left is cleared first so it stays empty when no placeholder accepts the word.
            cmd_left = ""

            testcmd3 = New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & wildmtchcmd & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) ", Connection)
            cmdfnd2 = testcmd3.ExecuteReader

            While cmdfnd2.Read()
                ' Columns are read by ordinal: 0 is the row index, 1 the command text and 7 a
                ' Boolean that allows deeper levels. Any change to the table's column order breaks
                ' these reads.
                cmmd1 = cmdfnd2(1)
                Dim ab As Object = hyphen1
                rval = 0
                ' tblind(7) is set before the check, so when no candidate passes it still holds
                ' the index of the last row tried.
                tblind(7) = cmdfnd2(0)
                Dim sted As Boolean = syntaxtblecheck(cmmd1, ab)
                If sted = True Then
                    ' The next word cmdtypedsplit(8) is passed on only when the row allows deeper
                    ' words and cmdlvl is 7 or more.
                    If (cmdfnd2(7) = True) And cmdlvl >= 7 Then
                        Call check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
                    End If
                    ' The loop stops at the first accepted placeholder whether or not it
                    ' descended, so later placeholders are never tried.
                    Exit While
                End If
            End While

            cmdfnd2.Close()
        ElseIf scmdind >= 2 Then
            ' Two or more prefix matches, e.g. "s" matching two stored words, give this message.
            ' Exit Sub skips the closing rval reset.
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf scmdind = 1 Then


            ' The query is run again to read the single row, because the counting reader was
            ' closed without keeping values.
            testcmd3 = New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) ", Connection)
            testcmd3.Parameters.AddWithValue("@command", cmdtyped)
            cmdfnd2 = testcmd3.ExecuteReader
            ' Read's result is not tested; the count of one from the first query is what this
            ' relies on.
            cmdfnd2.Read()
            cmmd1 = cmdfnd2(1)
            ' CommandWords(7) gets the full stored word, so an abbreviation is expanded. Only this
            ' branch sets it; the placeholder branch leaves CommandWords(7) unchanged.
            CommandWords(7) = cmdfnd2(1)
            tblind(7) = cmdfnd2(0)
            ' cmdlvl 6 marks word 7 as the last one handled here: the stored word goes to
            ' cmd_left. A higher cmdlvl with the flag set passes cmdtypedsplit(8) to the ninth
            ' level.
            If (cmdfnd2(7) = True) And cmdlvl >= 7 Then
                Call check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
            ElseIf (cmdfnd2(7) = True) And cmdlvl >= 6 Then
                ' A row whose text is "end_cmd" leaves cmd_left empty; any other row puts its
                ' stored command text there.
                If cmmd1 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmmd1
                End If
            ElseIf ((cmdfnd2(7) = False) And cmdlvl = 6) Then
                If cmmd1 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmmd1
                End If
            End If
            cmdfnd2.Close()
        End If
        rval = 0
    End Sub


    ''' <summary>
    ''' Same three-way match as the eighth level, one table deeper on tblsublabcmds8. It records
    ''' tblind(8) and CommandWords(8) and shifts each cmdlvl threshold up by one.
    ''' </summary>
    Private Sub check_commandin_ninthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim hyphen1 As String
        hyphen1 = cmdtyped
        Dim wildmtchcmd As String
        wildmtchcmd = "<%"
        cmdtyped = cmdtyped & "%"
        Dim scmdind As Integer
        Dim cmmd1 As String
        scmdind = 0
        Dim testcmd2 As OleDbCommand
        Dim cmdfnd4 As OleDbDataReader

        ' The chain gains tblsublabcmds7, restricted to tblind(7) from the eighth level, so this
        ' must run only after that level has matched.
        testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) ", Connection)
        testcmd2.Parameters.AddWithValue("@command", cmdtyped)
        cmdfnd4 = testcmd2.ExecuteReader
        While cmdfnd4.Read
            scmdind = scmdind + 1
        End While
        cmdfnd4.Close()

        If scmdind = 0 Then


            cmd_left = ""

            testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & wildmtchcmd & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) ", Connection)
            cmdfnd4 = testcmd2.ExecuteReader

            While cmdfnd4.Read()
                cmmd1 = cmdfnd4(1)
                Dim ab As Object = hyphen1
                rval = 0
                ' As at the eighth level, tblind(8) holds the last candidate tried if none passes
                ' syntaxtblecheck.
                tblind(8) = cmdfnd4(0)
                Dim sted As Boolean = syntaxtblecheck(cmmd1, ab)
                If sted = True Then
                    ' Descends to the tenth level with cmdtypedsplit(9) only when the row flag is
                    ' set and cmdlvl is at least 8.
                    If (cmdfnd4(7) = True) And cmdlvl >= 8 Then
                        Call check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
                    End If
                    Exit While
                End If
            End While

            cmdfnd4.Close()
        ElseIf scmdind >= 2 Then
            ' Ambiguous prefix at this level; returns without resetting rval.
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf scmdind = 1 Then


            testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) ", Connection)
            testcmd2.Parameters.AddWithValue("@command", cmdtyped)
            cmdfnd4 = testcmd2.ExecuteReader
            cmdfnd4.Read()
            cmmd1 = cmdfnd4(1)
            ' Stores the full word for position 8, expanding any abbreviation typed.
            CommandWords(8) = cmdfnd4(1)
            tblind(8) = cmdfnd4(0)
            If (cmdfnd4(7) = True) And cmdlvl >= 8 Then
                Call check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
            ElseIf (cmdfnd4(7) = True) And cmdlvl >= 7 Then
                If cmmd1 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmmd1
                End If
            ElseIf ((cmdfnd4(7) = False) And cmdlvl = 7) Then
                If cmmd1 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmmd1
                End If
            End If
            cmdfnd4.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Deepest level, matched against tblsublabcmds9. It never descends further, and a single match
    ''' always sets cmd_left whatever column 7 or cmdlvl hold.
    ''' </summary>
    Private Sub check_commandin_tenthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim hyphen1 As String
        hyphen1 = cmdtyped
        Dim wildmtchcmd As String
        wildmtchcmd = "<%"
        cmdtyped = cmdtyped & "%"
        Dim scmdind As Integer
        Dim cmmd1 As String
        scmdind = 0
        Dim testcmd2 As OleDbCommand
        Dim cmdfnd4 As OleDbDataReader

        ' The chain now runs through tblsublabcmds8 limited by tblind(8), so the ninth level must
        ' have matched first.
        testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) ", Connection)
        testcmd2.Parameters.AddWithValue("@command", cmdtyped)
        cmdfnd4 = testcmd2.ExecuteReader
        While cmdfnd4.Read
            scmdind = scmdind + 1
        End While
        cmdfnd4.Close()

        If scmdind = 0 Then


            cmd_left = ""

            testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & wildmtchcmd & "' and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) ", Connection)
            cmdfnd4 = testcmd2.ExecuteReader

            While cmdfnd4.Read()
                cmmd1 = cmdfnd4(1)
                Dim ab As Object = hyphen1
                rval = 0
                ' Unlike the shallower levels, the fallback loop here records no tblind(9) and
                ' only stops at the first accepted placeholder.
                Dim sted As Boolean = syntaxtblecheck(cmmd1, ab)
                If sted = True Then
                    Exit While
                End If
            End While

            cmdfnd4.Close()
        ElseIf scmdind >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf scmdind = 1 Then


            testcmd2 = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) ", Connection)
            testcmd2.Parameters.AddWithValue("@command", cmdtyped)
            cmdfnd4 = testcmd2.ExecuteReader
            cmdfnd4.Read()
            cmmd1 = cmdfnd4(1)
            ' tblind(9) and CommandWords(9) are set only for a direct prefix match.
            tblind(9) = cmdfnd4(0)
            CommandWords(9) = cmdfnd4(1)
            ' "end_cmd" gives an empty cmd_left; any other row puts its stored text there.
            If cmmd1 = "end_cmd" Then
                cmd_left = ""
            Else
                cmd_left = cmmd1
            End If
            cmdfnd4.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Applies an interface configuration command to the database. On the "(config-subif)#" prompt
    ''' it updates subinterface tables through frame_int_index. Otherwise it runs every interface
    ''' helper in turn, each of which acts only when CommandWords matches.
    ''' </summary>
    Private Sub add_int_details(ByVal routvbles() As String, ByVal con_query As String)


        Dim dev_index As Integer
        dev_index = find_devind_from_intdevicetable()
        Dim routlen As Integer
        routlen = UBound(routvbles)
        Dim frame_int_index As Integer
        Dim cmdfrmresponse() As String
        ' query_rec is split on spaces, so "ip address A M" gives the address at index 2 and the
        ' mask at index 3.
        cmdfrmresponse = Split(query_rec, " ")
        ' Only the exact name "loopback" gets the number appended, e.g. loopback_int_num 0 gives
        ' "loopback0". The shared interface_type is changed, so every later update uses the
        ' suffixed name.
        If interface_type = "loopback" Then
            interface_type = "loopback" & loopback_int_num
        End If
        If prompt = "(config-subif)#" Then
            frame_int_index = fetch_indexfrom_frameiptable()

            ' The tests run in order, so "shutdown" and "no shutdown" are caught before any
            ' encapsulation form. Any other command reaches update_frame_map_table.
            If CommandWords(0) = "shutdown" Then
                update_tablefor_shutdowncommand_insubif(frame_int_index, dev_index)
            ElseIf CommandWords(0) = "no" And CommandWords(1) = "shutdown" Then
                update_tablefor_noshutdowncommand_insubif(frame_int_index, dev_index)
            ElseIf CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" Then
                update_tablefor_encapis_framerelay(frame_int_index, dev_index, routvbles)
            ElseIf CommandWords(0) = "encapsulation" And CommandWords(1) = "dot1q" Then
                update_tablefor_encapis_dotlq(frame_int_index, dev_index, routvbles)
            Else
                update_frame_map_table(frame_int_index, routvbles, routlen)
            End If
        Else
            ' InStr returns 0 when "serial" is absent (case-sensitive), so lmi-type on any other
            ' interface sets CommandFound False and writes nothing.
            If CommandWords(0) = "frame-relay" And CommandWords(1) = "lmi-type" Then
                If (InStr(interface_type, "serial") = 0) Then
                    CommandFound = False
                    Exit Sub
                End If
            End If
            If CommandWords(0) = "ip" And CommandWords(1) = "address" Then

                Dim ipaddr As String = cmdfrmresponse(2)
                Dim snmask As String = cmdfrmresponse(3)
                Dim testipassigntoanother As Boolean
                ' An address already in use elsewhere sets response and returns before any table
                ' update. routvalues is then also left uncleared.
                testipassigntoanother = check_iprepeat(ipaddr, deviceused, interface_type)
                If testipassigntoanother = True Then
                    response = "This address is already assigned." & "Please choose another Address"
                    Exit Sub
                End If

                Call adding_ipmaskto_routingtable(ipaddr, snmask, routvbles, routlen, dev_index)

            End If

            ' Every helper is called regardless of the command; each shown helper tests
            ' CommandWords and does nothing on a mismatch.
            update_interface_tablefor_encapframe_relay(dev_index, routvbles)
            update_interface_tablefor_shtdown_command(dev_index, routvbles, routlen)

            update_tablefor_cdpenablecommand(dev_index, routvbles, routlen)
            update_tablefor_clockrateandisdn(dev_index, routvbles, routlen)
            update_tablefor_otherconfcommands(dev_index, routvbles, routlen)
            Dim rv As Integer
            ' routvalues is module-wide, unlike the routvbles parameter, and is emptied so its
            ' values do not carry over to the next command.
            For rv = 0 To UBound(routvalues)
                routvalues(rv) = ""
            Next rv
        End If
    End Sub
    ''' <summary>
    ''' "no clock rate" and "no bandwidth" write 'Not Set' into every int_det column named in
    ''' routvbles for the row with this interface name and device ref. Column names are placed
    ''' directly into the SQL text, so they must be real int_det columns.
    ''' </summary>
    Private Sub update_tablefor_clockrateandisdn(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)

        If (CommandWords(0) = "no" And CommandWords(1) = "clock" And CommandWords(2) = "rate") Or (CommandWords(0) = "no" And CommandWords(1) = "bandwidth") Then
            Dim changecmd As OleDbCommand
            Dim tbl_feild As String
            Dim i As Integer
            For i = routlen To 0 Step -1
                tbl_feild = routvbles(i)
                changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = 'Not Set' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                changecmd.Parameters.AddWithValue("@int_name", interface_type)
                changecmd.ExecuteNonQuery()
            Next i

        End If
        ' An isdn command, or an interface name containing "dail" but not "IsdnBri", sets
        ' CommandFound False and empties routvalues. add_int_details calls
        ' update_tablefor_otherconfcommands next, which then writes nothing because every value is
        ' empty.
        If ((CommandWords(0) = "isdn") Or (InStr(interface_type, "dail") <> 0)) And InStr(interface_type, "IsdnBri") = 0 Then
            CommandFound = False
            Dim lv As Integer
            For lv = 0 To UBound(routvalues)
                routvalues(lv) = ""
            Next lv
            Exit Sub
        Else

        End If

    End Sub
    ''' <summary>
    ''' Pairs the i-th column name in routvbles with the j-th entry of routvalues. j is zero at
    ''' start and advances only after a write, so an empty value stops all further writes. For
    ''' example, columns {colA, colB} with values {"64", ""} set colA only, and values {"", "x"}
    ''' write nothing.
    ''' </summary>
    Private Sub update_tablefor_otherconfcommands(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim changecmd As OleDbCommand
        Dim tbl_feild As String
        Dim i As Integer
        Dim j As Integer
        ' The three If blocks test different CommandWords(0) values, so at most one runs and the
        ' shared j never carries over between them.
        If (CommandWords(0) = "keepalive") Or (CommandWords(0) = "bandwidth") Or (CommandWords(0) = "clock" And CommandWords(1) = "rate") Or (CommandWords(0) = "description") Then
            For i = 0 To routlen Step 1
                If routvalues(j) <> "" Then
                    tbl_feild = routvbles(i)
                    ' OleDb binds ? by position, so the value parameter must be added before the
                    ' int_name parameter to match the order in the SQL.
                    changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    changecmd.Parameters.AddWithValue("@value", routvalues(j))
                    changecmd.Parameters.AddWithValue("@int_name", interface_type)
                    changecmd.ExecuteNonQuery()
                    j = j + 1
                End If

            Next i

        End If
        ' Any encapsulation other than frame-relay is written here; frame-relay is excluded from
        ' this block.
        If (CommandWords(0) = "encapsulation") And (CommandWords(1) <> "frame-relay") Then
            For i = 0 To routlen Step 1
                If routvalues(j) <> "" Then
                    tbl_feild = routvbles(i)
                    changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    changecmd.Parameters.AddWithValue("@value", routvalues(j))
                    changecmd.Parameters.AddWithValue("@int_name", interface_type)
                    changecmd.ExecuteNonQuery()
                    j = j + 1
                End If
            Next i

        End If
        ' Only the interface-dlci and lmi-type forms of frame-relay are stored by this block.
        If (CommandWords(0) = "frame-relay") And ((CommandWords(1) = "interface-dlci") Or (CommandWords(1) = "lmi-type")) Then
            For i = 0 To routlen Step 1
                If routvalues(j) <> "" Then
                    tbl_feild = routvbles(i)
                    changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    changecmd.Parameters.AddWithValue("@value", routvalues(j))
                    changecmd.Parameters.AddWithValue("@int_name", interface_type)
                    changecmd.ExecuteNonQuery()
                    j = j + 1
                End If
            Next i

        End If

    End Sub

    ''' <summary>
    ''' "cdp enable" writes 'enabled' and "no cdp enable" writes 'disabled' into every column named
    ''' in routvbles for this interface row. The two tests differ in CommandWords(0), so at most one
    ''' of them runs.
    ''' </summary>
    Private Sub update_tablefor_cdpenablecommand(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim changecmd As OleDbCommand
        Dim tbl_feild As String
        Dim i As Integer
        If (CommandWords(0) = "cdp" And CommandWords(1) = "enable") Then
            For i = routlen To 0 Step -1
                tbl_feild = routvbles(i)

                changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = 'enabled' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                changecmd.Parameters.AddWithValue("@int_name", interface_type)
                changecmd.ExecuteNonQuery()

            Next i
        End If
        If (CommandWords(0) = "no" And CommandWords(1) = "cdp" And CommandWords(2) = "enable") Then
            For i = routlen To 0 Step -1
                tbl_feild = routvbles(i)

                changecmd = New OleDbCommand("UPDATE int_det SET " & tbl_feild & "  = 'disabled' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                changecmd.Parameters.AddWithValue("@int_name", interface_type)
                changecmd.ExecuteNonQuery()

            Next i
        End If

    End Sub
End Module
