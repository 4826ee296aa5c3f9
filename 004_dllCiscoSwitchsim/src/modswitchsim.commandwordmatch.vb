' Resolves a typed switch command against a per-device tree of command tables in an OleDb
' database, matching each word as a prefix. check_commandinfirstlevel resolves a single word in
' tblsublabcmds. check_commandin_nextlevels splits a multi-word line and passes each later word
' down a chain of level routines, each querying the next table (tblsublabcmds1 to tblsublabcmds4)
' restricted to children of the rows matched above it. The chain shares module state:
' cmdtypedsplit holds the words, tblind the matched row keys per level, CommandWords the matched
' text, and cmd_left the outcome text. At each level one hit is accepted, several give "Ambigiuos
' Command", and none falls back to "<"-prefixed entries tested by syntaxtblecheck.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Creates a command on the shared Connection and binds each value to a "?" placeholder in the
    ''' order given. OleDb parameters are positional, so values must follow the order of the
    ''' placeholders in sql.
    ''' </summary>
    Private Function NewCommand(ByVal sql As String, ByVal ParamArray values() As String) As OleDbCommand
        Dim cmd As New OleDbCommand(sql, Connection)
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd
    End Function

    Private Sub check_commandinfirstlevel(ByVal qrec As String, ByVal doprompt As String)

        ' In a Jet/ACE LIKE pattern "[" opens a character class, so it is wrapped as "[[]" to
        ' match a literal bracket.
        qrec = Replace(qrec, "[", "[[]")
        ' Keeps the escaped word without a wildcard for the exact-word tests below.
        Dim cmdtyped As String = qrec
        ' The trailing "%" turns the word into a prefix pattern, e.g. "conf" becomes "conf%" and
        ' matches any stored command starting with "conf".
        qrec &= "%"

        Dim qdr As OleDbDataReader
        Dim countrecs As Integer = 0

        ' Only rows valid at the current prompt and for the device dev_used_ind are counted. The
        ' reader gives no row count up front, so rows are counted by reading them all, and the
        ' query is run again below to fetch the single hit.
        Dim qcm As OleDbCommand = NewCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", qrec, doprompt)
        qdr = qcm.ExecuteReader()
        While qdr.Read()
            countrecs += 1
        End While
        qdr.Close()

        ' No command at this prompt starts with the typed word.
        If countrecs = 0 Then
            cmd_left = "Command not found"

        ElseIf countrecs >= 2 Then
            ' These words are also prefixes of longer commands, e.g. "dial%" matches "dialer" as
            ' well, so when one is typed in full it is returned as is instead of being reported as
            ' ambiguous.
            If cmdtyped = "ip" Or cmdtyped = "dial" Or cmdtyped = "dialer" Then
                cmd_left = cmdtyped
                Exit Sub
            Else : cmd_left = "Ambigiuos Command" : Exit Sub
            End If
        ElseIf countrecs = 1 Then

            Dim qcmd1 As OleDbCommand = NewCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", qrec, doprompt)
            qdr = qcmd1.ExecuteReader()
            qdr.Read()
            ' Column 3 of the unique row becomes cmd_left, so an abbreviation resolves to the
            ' stored command word.
            cmd_left = qdr.Item(3)
            qdr.Close()
            Exit Sub

        End If
        ' Reached only when nothing matched, since every other branch exits first.
        rval = 0
    End Sub

    Private Sub check_commandin_nextlevels(ByVal qrec As String, ByVal doprompt As String)

        ' Clears state left by the previous line: tblind holds the matched row key for each word
        ' level and CommandWords the matched text.
        For i = 0 To 9 : tblind(i) = 0 : Next
        For i = 0 To UBound(CommandWords) : CommandWords(i) = "" : Next

        ' The bracket escape is applied before splitting, so every word handed to the deeper
        ' levels is already escaped.
        qrec = Replace(qrec, "[", "[[]")

        Dim spcmds As Integer
        Dim cmdtyped As String
        Dim qrdr As OleDbDataReader
        Dim qcmd1 As OleDbCommand
        ' cmdtypedsplit is module-level so each deeper routine can take its own word from it by
        ' index.
        cmdtypedsplit = Split(qrec, " ")
        ' spcmds counts the words after the second: "show ip route" has UBound 2, so spcmds is 1.
        ' For a one-word line it keeps its default of 0.
        If UBound(cmdtypedsplit) > 0 Then : spcmds = UBound(cmdtypedsplit) - 1 : End If
        cmdtyped = cmdtypedsplit(0)
        ' Only the first word gets its wildcard here; each level routine appends "%" to its own
        ' word.
        cmdtypedsplit(0) &= "%"
        Dim countrecs As Integer

        qcmd1 = NewCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & dev_used_ind, cmdtypedsplit(0), doprompt)
        qrdr = qcmd1.ExecuteReader()

        countrecs = 0
        While qrdr.Read()
            countrecs += 1
        End While
        qrdr.Close()

        ' Unlike the first-level check, a miss here clears cmd_left instead of setting a message.
        If countrecs = 0 Then
            cmd_left = ""
            Exit Sub
        ElseIf countrecs >= 2 Then
            If cmdtyped = "ip" Or cmdtyped = "dial" Or cmdtyped = "dialer" Then
                ' Equality instead of LIKE picks the one row whose command is exactly the typed
                ' word.
                qcmd1 = NewCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? And ref = " & dev_used_ind & " ", cmdtyped, doprompt)
                qrdr = qcmd1.ExecuteReader()
                qrdr.Read()
                CommandWords(0) = qrdr.Item(3)
                ' Column 0 is the value the deeper queries compare with tbl_index, tying the next
                ' word's lookup to children of this row.
                tblind(0) = qrdr.Item(0)
                qrdr.Close()
                If spcmds >= 0 Then
                    check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), spcmds)
                End If
                Exit Sub
            Else : cmd_left = "Ambigiuos Command" : Exit Sub
            End If
        ElseIf countrecs = 1 Then

            qcmd1 = NewCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & dev_used_ind, cmdtypedsplit(0), doprompt)
            qrdr = qcmd1.ExecuteReader()
            qrdr.Read()
            CommandWords(0) = qrdr.Item(3)
            tblind(0) = qrdr.Item(0)

            ' Column 13 decides whether the second word is looked up at all. The reader stays open
            ' during the descent and is closed after it returns.
            If qrdr.Item(13) = True And spcmds >= 0 Then
                check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), spcmds)
            End If
            qrdr.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' cmdindex is the first-level row key from tblind(0), and cmdlevels is the spcmds count from
    ''' check_commandin_nextlevels.
    ''' </summary>
    Private Sub check_commandin_secondlevel(ByVal cmdtyped As String, ByVal cmdindex As Integer, ByVal cmdlevels As Integer)

        ' qrecb is the word with single quotes doubled and no wildcard, used for the argument test
        ' in the fallback below.
        Dim qrecb As String = Replace(cmdtyped, "'", "''")
        cmdtyped &= "%"
        ' "<%" matches stored entries beginning with "<", tried only when no keyword matches.
        Dim af3 As String = "<%"

        Dim qrdr, qrdr1 As OleDbDataReader
        Dim qcmd1 As OleDbCommand
        Dim countrecs As Integer
        Dim cmdanylevels As String
        Dim sptest As Object

        ' LIKE against the integer key with no wildcard acts as an equality test, so only children
        ' of the matched first-level row on this device are counted.
        qcmd1 = NewCommand("select * from tblsublabcmds1 where command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", cmdtyped)
        qrdr = qcmd1.ExecuteReader()
        countrecs = 0
        While qrdr.Read()
            countrecs += 1
        End While
        qrdr.Close()

        If countrecs = 0 Then
            cmd_left = ""
            ' Fallback: each "<" entry under the same parent is tried in command order. tblind(0)
            ' holds the same key the caller passed as cmdindex.
            qcmd1 = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE command like '" & af3 & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ) order by tblsublabcmds1.command ", Connection)

            qrdr1 = qcmd1.ExecuteReader

            While qrdr1.Read
                cmdanylevels = qrdr1.Item(1) : sptest = qrecb
                rval = 0
                ' Set on every candidate, so after the loop tblind(1) holds the accepted entry, or
                ' the last one tried if none passed.
                tblind(1) = qrdr1.Item(0)
                ' The first entry syntaxtblecheck accepts for the typed word wins. The third word
                ' is looked up only if column 7 allows it and the line has one (cmdlevels >= 1).
                ' CommandWords(1) is not set on this path.
                If syntaxtblecheck(cmdanylevels, sptest) = True Then
                    If qrdr1.Item(7) = True And cmdlevels >= 1 Then : check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
                    End If
                    Exit While
                End If
            End While
            qrdr1.Close()


        ElseIf countrecs >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf countrecs = 1 Then
            qcmd1 = NewCommand("select * from tblsublabcmds1 where command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", cmdtyped)
            qrdr = qcmd1.ExecuteReader()
            qrdr.Read()

            cmdanylevels = qrdr.Item(1)
            CommandWords(1) = qrdr.Item(1)
            tblind(1) = qrdr.Item(0)

            ' With column 7 true and a third word present, the search descends. Otherwise the
            ' matched word becomes cmd_left when the line ends here, e.g. "show ip" gives UBound
            ' 1, cmdlevels 0, and cmd_left is the stored second word. If column 7 is false but
            ' more words follow, cmd_left is left as it was.
            If qrdr.Item(7) = True And cmdlevels >= 1 Then : check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
            ElseIf qrdr.Item(7) = True And cmdlevels >= 0 Then : cmd_left = cmdanylevels
            ElseIf qrdr.Item(7) = False And cmdlevels = 0 Then : cmd_left = cmdanylevels
            End If

            qrdr.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' cmdlvl is the same count. Each level compares it with a bound one higher than the level
    ''' above, so word n+1 is looked up only when cmdlvl &gt;= n.
    ''' </summary>
    Private Sub check_commandin_thirdlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim af3 As String = "<%"
        Dim qrecb As String = Replace(cmdtyped, "'", "''")
        Dim cmdanylevels As String

        cmdtyped &= "%"

        ' The nested IN subqueries limit the search to children of tblind(1), itself a child of
        ' tblind(0) on this device, so one word can mean different things under different parents.
        Dim q3 As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like ? and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
        Dim qcmd1 As OleDbCommand = NewCommand(q3, cmdtyped)
        Dim qrdr1, qrdr As OleDbDataReader
        qrdr1 = qcmd1.ExecuteReader()
        Dim countrecs As Integer
        countrecs = 0
        While qrdr1.Read()
            countrecs += 1
        End While
        qrdr1.Close()


        If countrecs = 0 Then

            cmd_left = ""

            Dim sptest As Object
            Dim q3a As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & af3 & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
            Dim qcmd1a As New OleDbCommand(q3a, Connection)
            Dim qrdr1a As OleDbDataReader
            qrdr1a = qcmd1a.ExecuteReader()

            While qrdr1a.Read
                cmdanylevels = qrdr1a.Item(1)
                sptest = qrecb
                rval = 0
                tblind(2) = qrdr1a.Item(0)
                If syntaxtblecheck(cmdanylevels, sptest) = True Then
                    ' A fourth word exists when cmdlvl >= 2, e.g. "a b c d" has UBound 3 and
                    ' cmdlvl 2.
                    If qrdr1a.Item(7) = True And cmdlvl >= 2 Then : check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)
                    End If
                    Exit While
                End If
            End While

            qrdr1a.Close()

        ElseIf countrecs >= 2 Then

            cmd_left = "Ambigiuos Command"
            Exit Sub
        Else
            ' The same query is rerun to read the single row that was counted.
            qcmd1 = NewCommand(q3, cmdtyped)
            qrdr1 = qcmd1.ExecuteReader()
            qrdr1.Read()
            cmdanylevels = qrdr1.Item(1)
            CommandWords(2) = qrdr1.Item(1)
            tblind(2) = qrdr1.Item(0)
            If qrdr1.Item(7) = True And cmdlvl >= 2 Then
                check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)

            Else

                ' cmdlvl of 1 means this third word is the last one typed, so its stored text
                ' becomes cmd_left.
                If qrdr1.Item(7) = True And cmdlvl >= 1 Then
                    cmd_left = cmdanylevels


                ElseIf qrdr1.Item(7) = False And cmdlvl = 1 Then
                    cmd_left = cmdanylevels
                End If
            End If
            qrdr1.Close()
        End If
        rval = 0
    End Sub
    Private Sub check_commandin_fourthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim af3 As String
        Dim countrecs As Integer
        Dim cmdanylevels As String

        ' Unlike the second and third levels, qrecb keeps single quotes as typed.
        Dim qrecb As String = cmdtyped
        af3 = "<%"
        cmdtyped &= "%"
        Dim qrdr2, qrdr As OleDbDataReader
        ' Adds one more nesting than the third-level query, chaining tblind(2) to tblind(1) to
        ' tblind(0) to the device.
        Dim q4 As String = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "))) order by tblsublabcmds3.command"

        countrecs = 0
        Dim qcmd1 As OleDbCommand = NewCommand(q4, cmdtyped)

        qrdr2 = qcmd1.ExecuteReader()
        While qrdr2.Read()
            countrecs += 1
        End While
        qrdr2.Close()

        If countrecs = 0 Then
            cmd_left = ""

            Dim q4a As String = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & af3 & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command"

            Dim qcmd1a As New OleDbCommand(q4a, Connection)
            Dim qrdra As OleDbDataReader
            qrdra = qcmd1a.ExecuteReader()
            Dim sptest As Object
            While qrdra.Read
                cmdanylevels = qrdra.Item(1)
                sptest = qrecb
                rval = 0
                tblind(3) = qrdra.Item(0)
                If syntaxtblecheck(cmdanylevels, sptest) = True Then
                    ' Descends only when a fifth word was typed (cmdlvl >= 3).
                    If qrdra.Item(7) = True And cmdlvl >= 3 Then : check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)
                    End If
                    Exit While
                End If
            End While

            qrdra.Close()

        ElseIf countrecs >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        Else


            qcmd1 = NewCommand(q4, cmdtyped)

            qrdr = qcmd1.ExecuteReader()
            qrdr.Read()
            cmdanylevels = qrdr.Item(1)
            CommandWords(3) = qrdr.Item(1)
            tblind(3) = qrdr.Item(0)

            ' Thresholds are 3 to descend and 2 for this being the last word, continuing the
            ' pattern of the levels above.
            If qrdr.Item(7) = True And cmdlvl >= 3 Then
                check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)
            ElseIf qrdr.Item(7) = True And cmdlvl >= 2 Then

                ' A stored word of "end_cmd" yields an empty cmd_left instead of being returned as
                ' the command.
                If cmdanylevels <> "end_cmd" Then
                    cmd_left = cmdanylevels


                Else : cmd_left = ""
                End If
            ElseIf qrdr.Item(7) = False And cmdlvl = 2 Then

                If cmdanylevels <> "end_cmd" Then
                    cmd_left = cmdanylevels
                Else : cmd_left = ""
                End If
            End If
            qrdr.Close()
        End If

        rval = 0

    End Sub
    ''' <summary>
    ''' Deepest level shown; it works the same way on tblsublabcmds4 and hands word 5 to
    ''' check_commandin_sixthlevel when cmdlvl &gt;= 4.
    ''' </summary>
    Private Sub check_commandin_fifthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim af3 As String
        Dim qrecb As String = cmdtyped
        af3 = "<%"
        cmdtyped &= "%"
        Dim countrecs As Integer = 0
        Dim cmdanylevels As String
        Dim qrdr3, qrdr As OleDbDataReader
        ' The chain of four subqueries ties this table's rows to the exact path tblind(3) to
        ' tblind(0) matched for the earlier words.
        Dim q5 As String = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command"
        Dim qcmd1 As OleDbCommand = NewCommand(q5, cmdtyped)
        qrdr3 = qcmd1.ExecuteReader()
        While qrdr3.Read
            countrecs += 1
        End While
        qrdr3.Close()
        If countrecs = 0 Then
            cmd_left = ""

            Dim q5a As String = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & af3 & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command "

            Dim qcmd1a As New OleDbCommand(q5a, Connection)
            Dim qrdra As OleDbDataReader
            qrdra = qcmd1a.ExecuteReader()

            Dim sptest As Object
            While qrdra.Read
                cmdanylevels = qrdra.Item(1)
                sptest = qrecb
                rval = 0
                tblind(4) = qrdra.Item(0)
                ' As at the shallower levels, the first "<" entry accepted by syntaxtblecheck
                ' stops the loop, and tblind(4) keeps its key.
                If syntaxtblecheck(cmdanylevels, sptest) = True Then
                    If qrdra.Item(7) = True And cmdlvl >= 4 Then : check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
                    End If
                    Exit While
                End If
            End While

            qrdra.Close()


        ElseIf countrecs >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        Else


            qcmd1 = NewCommand(q5, cmdtyped)

            qrdr = qcmd1.ExecuteReader()
            qrdr.Read()
            cmdanylevels = qrdr.Item(1)
            CommandWords(4) = qrdr.Item(1)
            tblind(4) = qrdr.Item(0)

            If qrdr.Item(7) = True And cmdlvl >= 4 Then
                check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
            ElseIf qrdr.Item(7) = True And cmdlvl >= 3 Then
                ' "end_cmd" here likewise clears cmd_left instead of returning the stored text.
                If cmdanylevels <> "end_cmd" Then
                    cmd_left = cmdanylevels
                Else : cmd_left = ""
                End If
            ElseIf qrdr.Item(7) = False And cmdlvl = 3 Then

                If cmdanylevels <> "end_cmd" Then
                    cmd_left = cmdanylevels
                Else : cmd_left = ""
                End If
            End If
            qrdr.Close()

        End If

        ' rval is zeroed on leaving, as at every other level, unless the ambiguous branch exits
        ' first.
        rval = 0

    End Sub
End Module
