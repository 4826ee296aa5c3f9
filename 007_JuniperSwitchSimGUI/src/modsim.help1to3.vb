' Builds the help text for a typed command by walking a command tree stored in the commands2,
' commands3 and commands4 tables, where each row points to its parent through ref and cmd_index.
' check_help_commandinseclevel matches the third typed word against commands2 under cmdindex(1).
' If no row matches, it tries the angle-bracket placeholder rows instead. It then either goes down
' to check_help_commandinthirdlevel or lists the children through the check_nextlevel functions.
' State is shared through module variables: cmd_typed_split holds the typed words, and commands
' and cmdindex record the matched word and node key at each level. Each level's cmdindex entry
' must be set before the deeper lookups read it, and every path appends its lines to cmd_help,
' which nothing here clears.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Math


Partial Module modsim

    ''' <summary>
    ''' Appends one line to cmd_help for each commands2 row whose ref equals cmdindex(1), so
    ''' cmdindex(1) must already hold the matched first-level key. Returns the whole accumulated
    ''' cmd_help. In edit mode only non-leaf rows are listed; in any other mode every child is
    ''' listed.
    ''' </summary>
    Private Function fetch_nextlevelcommand1(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhr As Boolean) As String


        Dim cmfetch_command3 As OleDbCommand
        Dim readr_fetch_command3 As OleDbDataReader
        Dim end_command_string As String = ""


        ' The order by keeps the help lines alphabetical. The whole table is read, and rows are
        ' filtered one by one in the loop rather than in SQL.
        cmfetch_command3 = New OleDbCommand("SELECT * From commands2 order by commands2.command ", Connection)
        readr_fetch_command3 = cmfetch_command3.ExecuteReader

        ' A 'carriage return' line comes first when all of these hold: the first word is edit, the
        ' typed text has more than one word, the parent is not a leaf and the next command is not
        ' on the same hierarchy.
        If leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhr = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"

            cmd_help = cmd_help & end_command_string

        End If

        While readr_fetch_command3.Read

            ' Keeps only children of the matched node. The leaf_stmt test filters only when the
            ' first word is edit, so outside edit mode leaf rows are listed too.
            If readr_fetch_command3("ref") = cmdindex(1) And (readr_fetch_command3("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                ' A row named end_cmd is shown as 'carriage return' instead of its stored name.
                If readr_fetch_command3("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & readr_fetch_command3("command")

                End If

                ' Pads the command name to 40 characters so the descriptions line up in one
                ' column; for example, a 9-character command gets 31 spaces. Space needs a count
                ' that is not negative, so command names must stay within 40 characters. A null
                ' command_desc adds nothing.
                cmd_help = cmd_help & Space(40 - Len(readr_fetch_command3("command"))) & IIf(IsDBNull(readr_fetch_command3("command_desc")), "", readr_fetch_command3("command_desc"))


            End If

        End While
        readr_fetch_command3.Close()
        Return cmd_help

    End Function
    ''' <summary>
    ''' Matches the third typed word, cmd_typed_split(2), as a prefix against the commands2 children
    ''' of cmdindex(1). Records the match in commands(1) and cmdindex(2), then picks the help to
    ''' produce from the row's nextlevel flag and the number of words typed.
    ''' </summary>
    Private Sub check_help_commandinseclevel(ByVal cmd_typed As String)
        ' The trailing % turns the typed word into a prefix pattern, so 'os' matches 'ospf' and
        ' any other command that begins with 'os'.
        Dim cmpart3 As String = cmd_typed_split(2) & "%"
        Dim cmpart3_exact As String = cmd_typed_split(2)
        Dim cmfetch_command3 As OleDbCommand
        Dim readr_fetch_command3 As OleDbDataReader
        Dim syntax_valid As Boolean


        Dim rows_counted As Integer = 0
        Dim end_command_string As String = ""


        ' OleDb parameters are positional: the first AddWithValue fills the first ? and the second
        ' fills the ? in the subquery, so their order must follow the SQL. The subquery's LIKE has
        ' no wildcard, so it acts as an equality test that selects the children of the current
        ' first-level node.
        cmfetch_command3 = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like ? and ref in" & _
                                            "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) ", Connection)
        cmfetch_command3.Parameters.AddWithValue("@command", cmpart3)
        cmfetch_command3.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
        readr_fetch_command3 = cmfetch_command3.ExecuteReader
        ' This pass only counts the matches. The count decides between the identifier fallback, a
        ' unique match and an ambiguous prefix.
        While readr_fetch_command3.Read
            rows_counted = rows_counted + 1

        End While

        readr_fetch_command3.Close()


        If rows_counted = 0 Then

            'if the typed command which is currently being checked if it is a help command - is not help command
            'then check if we have angle bracs as subcommmmands3 for the subcommands2 with in which the typed command is contained
            anglebrac_checkfor_helpcmdinseclevel(cmd_typed)

        ElseIf rows_counted >= 2 Then
            ' Takes the first row returned for the prefix. Rows are ordered by command, so the
            ' exact word comes before the longer commands it begins.
            If cmpart3_exact = "rip" Or cmpart3_exact = "ospf" Then
                ' When several rows match, only the exact words rip and ospf are resolved; any
                ' other ambiguous prefix leaves cmd_help unchanged.
                cmfetch_command3 = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like ? and ref in" & _
                                            "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) order by commands2.command ", Connection)
                cmfetch_command3.Parameters.AddWithValue("@command", cmpart3)
                cmfetch_command3.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
                readr_fetch_command3 = cmfetch_command3.ExecuteReader
                readr_fetch_command3.Read()
                ' commands(1) keeps the matched command name and cmdindex(2) keeps its key. The
                ' third-level check and the commands3 listing both read cmdindex(2) as the parent
                ' key.
                commands(1) = readr_fetch_command3("command")

                cmdindex(2) = readr_fetch_command3("cmd_index")


                Dim leaf_statement As Boolean
                Dim next_cmdsamehierarchy As Boolean


                leaf_statement = readr_fetch_command3("leaf_stmt")
                next_cmdsamehierarchy = readr_fetch_command3("nextcmd_same_hierarchy")

                ' UBound of cmd_typed_split is the word count minus one, so > 2 means a fourth
                ' word follows and = 2 means the third word is the last. For example, 'set
                ' protocols ospf' has UBound 2, so a node whose nextlevel is true gets its
                ' commands3 children listed.
                If readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) > 2 Then


                    check_help_commandinthirdlevel(cmd_typed, leaf_statement)

                ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) = 2 Then

                    ' When the node has no deeper level and nothing is typed after this word, the
                    ' only completion offered is 'carriage return'.
                    cmd_help = cmd_help & vbCrLf & "carriage return"

                    cmd_help = cmd_help & end_command_string

                ElseIf readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) = 2 Then


                    ' The listing function appends to cmd_help and returns it, so this assignment
                    ' keeps the earlier text rather than replacing it.
                    cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, leaf_statement, next_cmdsamehierarchy)


                ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) > 2 Then

                End If
                readr_fetch_command3.Close()
            End If

        ElseIf rows_counted = 1 Then

            ' A unique prefix match is queried again to read its columns, because the counting
            ' reader is already closed. The dispatch below is the same as in the rip/ospf branch,
            ' and a node with no deeper level but more words typed adds nothing.
            cmfetch_command3 = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like ? and ref in" & _
                                            "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) ", Connection)
            cmfetch_command3.Parameters.AddWithValue("@command", cmpart3)
            cmfetch_command3.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
            readr_fetch_command3 = cmfetch_command3.ExecuteReader
            readr_fetch_command3.Read()
            commands(1) = readr_fetch_command3("command")

            cmdindex(2) = readr_fetch_command3("cmd_index")


            Dim leaf_statement As Boolean
            Dim next_cmdsamehierarchy As Boolean


            leaf_statement = readr_fetch_command3("leaf_stmt")
            next_cmdsamehierarchy = readr_fetch_command3("nextcmd_same_hierarchy")

            If readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) > 2 Then


                check_help_commandinthirdlevel(cmd_typed, leaf_statement)

            ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) = 2 Then

                cmd_help = cmd_help & vbCrLf & "carriage return"


                cmd_help = cmd_help & end_command_string

            ElseIf readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) = 2 Then


                cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, leaf_statement, next_cmdsamehierarchy)


            ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) > 2 Then

            End If
            readr_fetch_command3.Close()



        End If
        'end of ref_cmdindex1if block***********

    End Sub

    ''' <summary>
    ''' Handles a third word that matches no listed command. It tries each commands2 child of
    ''' cmdindex(1) whose name starts with '&lt;', and identfier_syntax_validate decides whether the
    ''' typed word fits that placeholder.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel(ByVal cmd_typed As String)
        Dim cmpart3 As String = "<%"
        Dim leafstmt As Boolean
        Dim cmfetch_command3 As OleDbCommand
        Dim readr_fetch_command3 As OleDbDataReader
        Dim subcommands2_refnormal As String
        Dim cmd_typedstr As String
        Dim table_name_cmd1a As String
        Dim syntax_valid As Boolean
        Dim next_cmdsamehierarchy As Boolean


        Dim end_command_string As String = ""


        cmfetch_command3 = New OleDbCommand("SELECT * From commands2 WHERE command like ? and ref in" & _
                                             "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) ", Connection)
        cmfetch_command3.Parameters.AddWithValue("@command", cmpart3)
        cmfetch_command3.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
        readr_fetch_command3 = cmfetch_command3.ExecuteReader
        While readr_fetch_command3.Read
            subcommands2_refnormal = readr_fetch_command3("command")
            cmd_typedstr = cmd_typed_split(2)
            syntax_valid = identfier_syntax_validate(subcommands2_refnormal, cmd_typedstr)

            If syntax_valid = True Then

                ' On a fit, the typed value itself is stored as the matched word, not the
                ' placeholder name.
                commands(1) = cmd_typed_split(2)
                ' The first three branches end the loop, so the first fitting placeholder decides
                ' the help. The last branch goes down a level and lets the loop continue with
                ' later placeholders. With no deeper level and four or more words typed, the
                ' search stops without adding help.
                If readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) >= 3 Then
                    Exit While
                ElseIf readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) = 2 Then


                    ' cmdindex(2) must be set before the listing call, which filters commands3
                    ' rows by it. The typed value is passed along so the listing can test its
                    ' prefix.
                    cmdindex(2) = readr_fetch_command3("cmd_index")

                    leafstmt = readr_fetch_command3("leaf_stmt")
                    next_cmdsamehierarchy = readr_fetch_command3("nextcmd_same_hierarchy")
                    'this function also checks for help command i.e the 3rd part of the typed command typed in the 2nd level
                    cmd_help = check_nextlevelhelpcommand_forseclevel(cmd_typed, leafstmt, next_cmdsamehierarchy, cmd_typedstr)
                    Exit While

                ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) = 2 Then

                    cmd_help = cmd_help & vbCrLf & "carriage return"


                    cmd_help = cmd_help & end_command_string


                    Exit While

                ElseIf readr_fetch_command3("nextlevel") = True Then

                    ' Reached when more than three words were typed and the placeholder has a
                    ' deeper level. This branch does not leave the loop.
                    cmdindex(2) = readr_fetch_command3("cmd_index")
                    'leafstmt = 0 indicates there is another command for the lowest level command
                    leafstmt = readr_fetch_command3("leaf_stmt")
                    check_help_commandinthirdlevel(cmd_typed, leafstmt)


                End If

            End If


        End While
        readr_fetch_command3.Close()
    End Sub

    ''' <summary>
    ''' Lists the commands3 children of cmdindex(2) after an identifier matched at the second level,
    ''' and returns the accumulated cmd_help. Each row is listed under the first of three rules it
    ''' meets, checked in order. The rules are: a leaf row outside edit mode; a non-leaf row flagged
    ''' nextcmd_same_hierarchy; a non-leaf row when the identifier's text before its first hyphen is
    ''' se.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhrchy As Boolean, ByVal identifier_value As String) As String

        Dim cmfetch_command3 As OleDbCommand
        Dim readr_fetch_command3 As OleDbDataReader
        Dim end_command_string As String = ""
        Dim cmd_typedsplit() As String
        Dim col2_readr As String = ""

        ' Reads all of commands3 in name order; the loop picks rows one by one.
        cmfetch_command3 = New OleDbCommand("SELECT * From commands3 order by commands3.command ", Connection)
        readr_fetch_command3 = cmfetch_command3.ExecuteReader

        If leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & end_command_string

        End If

        While readr_fetch_command3.Read

            ' Splits the typed identifier on hyphens. If there is at least one hyphen, col2_readr
            ' gets the trimmed first part, so 'se-1' gives 'se'; otherwise it stays empty. The
            ' result does not depend on the row, so it is the same on every pass.
            cmd_typedsplit = Split(identifier_value, "-")
            If UBound(cmd_typedsplit) > 0 Then
                col2_readr = Trim(cmd_typedsplit(0))
            End If

            ' In edit mode a leaf row meets none of the three rules, so only non-leaf children
            ' appear there.
            If readr_fetch_command3("ref") = cmdindex(2) And readr_fetch_command3("leaf_stmt") = True And cmd_typed_split(0) <> "edit" Then

                If readr_fetch_command3("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & readr_fetch_command3("command")

                End If

                cmd_help = cmd_help & Space(40 - Len(readr_fetch_command3("command"))) & IIf(IsDBNull(readr_fetch_command3("command_desc")), "", readr_fetch_command3("command_desc"))



            ElseIf readr_fetch_command3("ref") = cmdindex(2) And readr_fetch_command3("leaf_stmt") = False And _
                readr_fetch_command3("nextcmd_same_hierarchy") = True Then

                If readr_fetch_command3("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & readr_fetch_command3("command")

                End If

                cmd_help = cmd_help & Space(40 - Len(readr_fetch_command3("command"))) & IIf(IsDBNull(readr_fetch_command3("command_desc")), "", readr_fetch_command3("command_desc"))

            ElseIf readr_fetch_command3("ref") = cmdindex(2) And readr_fetch_command3("leaf_stmt") = False And col2_readr = "se" Then

                ' A non-leaf row without the nextcmd_same_hierarchy flag is still listed when the
                ' identifier begins with se followed by a hyphen.
                If readr_fetch_command3("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & readr_fetch_command3("command")

                End If

                cmd_help = cmd_help & Space(40 - Len(readr_fetch_command3("command"))) & readr_fetch_command3("command_desc")

            End If


        End While
        readr_fetch_command3.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Gives the same listing as fetch_nextlevelcommand1 one level deeper: the commands3 rows whose
    ''' ref equals cmdindex(2). The parameters are untyped, so the comparisons with False run
    ''' late-bound under Option Strict Off.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel1(ByVal cmd_typed, ByVal leaf_stmt, ByVal nxtcmdhrchy) As String

        Dim cmfetch_command3_readr As OleDbDataReader

        Dim cmfetch_command3 As OleDbCommand

        Dim end_command_string As String = ""


        cmfetch_command3 = New OleDbCommand("SELECT * From commands3 order by commands3.command ", Connection)
        cmfetch_command3_readr = cmfetch_command3.ExecuteReader

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then

            cmd_help = cmd_help & vbCrLf & "carriage return"

            cmd_help = cmd_help & end_command_string
        End If

        While cmfetch_command3_readr.Read

            ' Outside edit mode every child is listed, leaf or not; in edit mode only non-leaf
            ' children are listed.
            If cmfetch_command3_readr("ref") = cmdindex(2) And (cmfetch_command3_readr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                If cmfetch_command3_readr("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cmfetch_command3_readr("command")

                End If
                cmd_help = cmd_help & Space(40 - Len(cmfetch_command3_readr("command"))) & cmfetch_command3_readr("command_desc")

            End If

        End While
        cmfetch_command3_readr.Close()
        Return cmd_help

    End Function

    ''' <summary>
    ''' Matches the fourth typed word against the commands3 children of cmdindex(2), whose parent
    ''' must in turn belong to cmdindex(1). Stores the match in commands(2) and cmdindex(3), then
    ''' dispatches the same way as the second-level check. leaf_stmt arrives as the flag of the
    ''' second-level match.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim cmpart4 As String = cmd_typed_split(3) & "%"

        Dim cmfetch_command4 As OleDbCommand
        Dim readr_fetch_command4 As OleDbDataReader
        Dim cmpart4_num As Integer
        Dim syntax_valid As Boolean

        Dim end_command_string As String = ""


        ' In edit mode, a leaf at the second level takes no further words, so nothing is added.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' The nested subqueries tie the commands3 rows to cmdindex(2) and that node to
            ' cmdindex(1). The three AddWithValue calls follow the order of the ? marks: the
            ' command pattern, then the second-level key, then the first-level key.
            cmfetch_command4 = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like ? and ref in" & _
                                                "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in" & _
                                                "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)) ", Connection)
            cmfetch_command4.Parameters.AddWithValue("@command", cmpart4)
            cmfetch_command4.Parameters.AddWithValue("@cmd_index2", CStr(cmdindex(2)))
            cmfetch_command4.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
            readr_fetch_command4 = cmfetch_command4.ExecuteReader
            While readr_fetch_command4.Read
                cmpart4_num = cmpart4_num + 1
            End While
            readr_fetch_command4.Close()
            'if the typed cmd is not in the list of commands3 attached to that parent commands2
            'check for identifier
            If cmpart4_num = 0 Then

                anglebrac_checkfor_helpcmdinthirdlevel(cmd_typed)

            ElseIf cmpart4_num >= 2 Then

            ElseIf cmpart4_num = 1 Then

                ' Only a unique prefix is resolved at this level; two or more matches leave
                ' cmd_help unchanged.
                cmfetch_command4 = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like ? and ref in" & _
                                                "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in" & _
                                                "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)) ", Connection)
                cmfetch_command4.Parameters.AddWithValue("@command", cmpart4)
                cmfetch_command4.Parameters.AddWithValue("@cmd_index2", CStr(cmdindex(2)))
                cmfetch_command4.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
                readr_fetch_command4 = cmfetch_command4.ExecuteReader
                readr_fetch_command4.Read()
                commands(2) = readr_fetch_command4("command")
                cmdindex(3) = readr_fetch_command4("cmd_index")


                Dim leafstmt As Boolean
                Dim nxt_cmdsamehier As Boolean


                ' leaf_stmt is ByVal, so overwriting it with this row's flag affects only this
                ' call. The new value is what goes to the fourth-level check and to the listing.
                leaf_stmt = readr_fetch_command4("leaf_stmt")
                nxt_cmdsamehier = readr_fetch_command4("nextcmd_same_hierarchy")

                ' UBound > 3 means a fifth word follows, and = 3 means the fourth word is the
                ' last.
                If readr_fetch_command4("nextlevel") = True And UBound(cmd_typed_split) > 3 Then

                    check_help_commandinfourthlevel(cmd_typed, leaf_stmt)

                ElseIf readr_fetch_command4("nextlevel") = False And UBound(cmd_typed_split) = 3 Then

                    cmd_help = cmd_help & vbCrLf & "carriage return"

                    cmd_help = cmd_help & end_command_string

                ElseIf readr_fetch_command4("nextlevel") = True And UBound(cmd_typed_split) = 3 Then

                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, nxt_cmdsamehier)

                ElseIf readr_fetch_command4("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                End If

                readr_fetch_command4.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Fallback for a fourth word that matches no listed commands3 child. It tries each
    ''' '&lt;'-named child of cmdindex(2) through identfier_syntax_validate, the same way the
    ''' second-level fallback does, and fills commands(2) and cmdindex(3).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel(ByVal cmd_typed As String)
        Dim cmpart4 As String = "<%"


        Dim subcommands3_refnormal As String
        Dim cmd_typedstr As String

        Dim cmfetch_command3 As OleDbCommand
        Dim syntax_valid As Boolean
        Dim readr_fetch_command3 As OleDbDataReader
        Dim next_cmdsamehierarchy As Boolean
        Dim cmpart4_num As Integer

        Dim end_command_string As String = ""


        cmfetch_command3 = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like ? and ref in" & _
                                            "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in" & _
                                            "(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)) ", Connection)
        cmfetch_command3.Parameters.AddWithValue("@command", cmpart4)
        cmfetch_command3.Parameters.AddWithValue("@cmd_index2", CStr(cmdindex(2)))
        cmfetch_command3.Parameters.AddWithValue("@cmd_index1", CStr(cmdindex(1)))
        readr_fetch_command3 = cmfetch_command3.ExecuteReader
        While readr_fetch_command3.Read
            subcommands3_refnormal = readr_fetch_command3("command")
            cmd_typedstr = cmd_typed_split(3)
            syntax_valid = identfier_syntax_validate(subcommands3_refnormal, cmd_typedstr)
            If syntax_valid = True Then

                commands(2) = cmd_typed_split(3)

                ' The first three branches end the loop. The last one goes down to the fourth
                ' level and continues with the remaining placeholders.
                If readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) >= 4 Then

                    Exit While
                ElseIf readr_fetch_command3("nextlevel") = True And UBound(cmd_typed_split) = 3 Then


                    cmdindex(3) = readr_fetch_command3("cmd_index")

                    Dim lfstmt As Boolean = readr_fetch_command3("leaf_stmt")
                    next_cmdsamehierarchy = readr_fetch_command3("nextcmd_same_hierarchy")

                    ' No identifier is passed here, so the hyphen-prefix rule of the second-level
                    ' listing has no counterpart at this level.
                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, lfstmt, next_cmdsamehierarchy)
                    Exit While

                ElseIf readr_fetch_command3("nextlevel") = False And UBound(cmd_typed_split) = 3 Then

                    cmd_help = cmd_help & vbCrLf & "carriage return"

                    cmd_help = cmd_help & end_command_string

                    Exit While

                ElseIf readr_fetch_command3("nextlevel") = True Then
                    'this function is called when there is a typed command at third level(in sub_cmds3 file)
                    'now we do not know whether the next level (sub_cmds4 have),
                    'in addition when value of next-level is True, it means that 3rd level command might either
                    'be a leaf statment(leaf_stmt=true) i.e the cmd might not have the following 4th level command
                    'OR the leaf_stmt might be 0 which implies that the 3rd level command hs following command(s)
                    'in the 4th level
                    cmdindex(3) = readr_fetch_command3("cmd_index")
                    Dim lfstmt As Boolean = readr_fetch_command3("leaf_stmt")
                    check_help_commandinfourthlevel(cmd_typed, lfstmt)

                End If
            End If

        End While
        readr_fetch_command3.Close()
    End Sub

    ''' <summary>
    ''' Lists the commands4 children of cmdindex(3) and returns the accumulated cmd_help. It uses
    ''' the same edit-mode filtering and 'carriage return' handling as the other listings.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean)

        Dim cmfetch_command3 As OleDbCommand
        Dim readr_fetch_command3 As OleDbDataReader
        Dim end_command_string As String = ""
        cmfetch_command3 = New OleDbCommand("SELECT * From commands4 order by commands4.command ", Connection)
        readr_fetch_command3 = cmfetch_command3.ExecuteReader

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then

            cmd_help = cmd_help & vbCrLf & "carriage return"

            cmd_help = cmd_help & end_command_string

        End If

        While readr_fetch_command3.Read

            ' ref is compared with cmdindex(3), so every caller sets cmdindex(3) before calling.
            If readr_fetch_command3("ref") = cmdindex(3) And (readr_fetch_command3("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                If readr_fetch_command3("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & readr_fetch_command3("command")

                End If

                cmd_help = cmd_help & Space(40 - Len(readr_fetch_command3("command"))) & readr_fetch_command3("command_desc")
            End If

        End While

        readr_fetch_command3.Close()
        Return cmd_help


    End Function


End Module
