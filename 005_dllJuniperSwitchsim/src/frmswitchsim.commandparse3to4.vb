Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    '*****************************************************************************************************************************
    'Description: This method will check whether command belongs to second level and if it is then it will determine
    '             whether third level exists.
    '*****************************************************************************************************************************
    ' Ver        Date       PR/CR          Comments
    ' 1.5.0.6   13/06/2014                 Initial creation 
    ' 1.1.22    30/12/2014                 Added tanslate function
    ' 1.1.27    02/02/2015                 Edit and rename support for command hierarchy
    ' 1.1.37    27/02/2015                 Change command name to check statement validity
    ' 1.2.9     16/08/2016                 Support for storing routing instance configuration
    '*****************************************************************************************************************************
    Private Sub checkfor_anglebracfor_seclevel()
        '<identfier> for second level & check whetehre leaf statement(if it is return ambigious command warning why inherenty
        'there is no real leaf statement and therfore the message Syntax error, expecting <identifier> should be disiplayed
        'as opossed to Ambigious command meesage.
        'If it is not a leaf statement the search for statement</end to complete the identifier 
        Dim syntaxvalidate As Boolean

        ' Resolves an <identifier> typed as word 2 under the commands1 row cmdindex(1). The status
        ' starts as the syntax-error message and stays so when no identifier row accepts word 2,
        ' or when more words follow an identifier that has no next level.
        Dim reader As OleDbDataReader
        Dim readerthirdlev As OleDbDataReader
        Dim reader4thlev As OleDbDataReader

        Dim query As String
        Dim queryendcmnd As String
        Dim queryfor4thlev As String

        Dim identifadderlevelcheck As String
        Dim ident_syntax As String
        ' A child row named end_cmd marks that its parent statement may end without further words.
        Dim cmdwithend As String = "end_cmd"
        Dim identwithend As String
        Dim command_withfourthlev As String
        Dim leaf_stmt As Boolean
        Dim bracket_index As String = "<%"
        Dim flagchk4mopv As Boolean
        Dim flag4endcmd As Boolean
        Dim identfier As String
        Dim if_hire_same_bnkflag As Boolean
        Dim endflag As Boolean


        '//search for <identifier> at the top level
        '//search for identifer that belongs to 2nd farther heirarchy
        command_withfourthlev = Replace(cmd_typed_split(1), "'", "''") & "%"
        cmd_status = "syntax error, expecting <identifier>."
        ' "<%" matches every commands2 command that starts with "<", that is, all identifier rows
        ' under the level-1 match. The cmd_index test carries no wildcard, so it acts as equality.
        queryfor4thlev = "SELECT * From commands2 " &
                                         "WHERE command like '" & bracket_index & "' and ref in(select " & "commands1.cmd_index from commands1 where " &
                                         "commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim cmd5 As OleDbCommand = New OleDbCommand(queryfor4thlev, con)
        reader = cmd5.ExecuteReader()
        ' Identifier rows are tried in reader order. Rows whose syntax check fails leave the
        ' status untouched; the first accepted row decides the exit cases below.
        While (reader.Read = True)
            identfier = CStr(reader("command"))
            ident_syntax = cmd_typed_split(2)
            syntaxvalidate = identfier_syntax_validate(identfier, ident_syntax)
            If syntaxvalidate = True Then
                ' Stores the typed value rather than the placeholder, because the value is what
                ' the configuration records.
                commands(1) = cmd_typed_split(2)
                cmd_smae_hier(1) = CBool(reader("nextcmd_same_hierarchy"))
                blnLeafStmt(1) = CBool(reader("leaf_stmt"))
                ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)
                For j = 0 To UBound(routvbles, 1)
                    routvbles(j) = ""
                Next
                find_rout_vbles(queryfor4thlev)
                identifadderlevelcheck = ""
                ' rename and annotate go through config_rename_check, and a False result ends the
                ' whole check. Other verbs write through config_modify. At this level the path key
                ' passed is empty.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, identifadderlevelcheck, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        reader.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, identifadderlevelcheck, cmd_typed_split(2))
                End If
                '******************************************
                If reader("nextlevel") = True And UBound(cmd_typed_split, 1) <= 2 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(2) = CInt(reader("cmd_index"))
                    '//search for <identifier> at the 3rd farther heirarchy
                    query = "SELECT * From commands3 " &
                                        "WHERE commands3.command like '" & cmdwithend & "' and ref in(SELECT commands2.cmd_index " &
                                        " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and " & "ref in(select commands1.cmd_index from commands1 where " &
                                        "commands1.command like '" & command_withfourthlev & "' )) "
                    ' This query finds the commands1 parent by matching typed word 1 as a prefix,
                    ' not by cmdindex(1). Quotes in the word are doubled so an apostrophe cannot
                    ' close the SQL literal.
                    Dim chkender As OleDbCommand = New OleDbCommand(query, con)
                    readerthirdlev = chkender.ExecuteReader()
                    ' An end_cmd child means the statement may stop here, so it is recorded with
                    ' an empty value.
                    If readerthirdlev.HasRows = True Then
                        cmd_status = ""
                        For j = 0 To UBound(routvbles, 1)
                            routvbles(j) = ""
                        Next
                        find_rout_vbles(query)
                        identifadderlevelcheck = ""
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, identifadderlevelcheck, "") = False Then
                                statementpathcheck = False
                                readerthirdlev.Close()
                                reader.Close()
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, identifadderlevelcheck, "")
                        End If

                    Else
                        ' With no end_cmd child, edit may not move into a leaf. A row whose next
                        ' command is not on the same hierarchy is accepted for verbs other than
                        ' set. Otherwise "Incomplete Command" stands.
                        If cmd_typed_split(0) = "edit" And reader("leaf_stmt") = True Then
                            cmd_status = "Synatx error,cannot move to that hiererchy"
                        ElseIf reader("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                            cmd_status = ""
                        End If
                    End If
                    readerthirdlev.Close()
                    ' The identifier was the last word, so no further identifier row needs trying.
                    Exit While
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split, 1) >= 3 Then
                    ' Extra words after an identifier with no next level leave the initial
                    ' syntax-error status.
                    Exit While
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split, 1) = 2 Then
                    cmd_status = ""
                    Exit While
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split, 1) > 2 Then
                    ' This is cleared, but check_commandinthirdlevel below resets the status on
                    ' entry.
                    cmd_status = ""
                    '*********************************************************************
                End If
                If reader("nextlevel") = True Then
                    cmdindex(2) = CInt(reader("cmd_index"))
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    check_commandinthirdlevel(leaf_stmt)
                    Exit While
                End If
            End If
        End While
        reader.Close()

    End Sub

    '******************************************************************************************************************************
    'Description: This method will check whether command belongs to third level and if it is then it will determine
    '             whether fourth level exists.
    '*****************************************************************************************************************************
    ' Ver        Date       PR/CR         Comments
    ' 1.1.27     02/02/2015               Initial creation
    ' 1.1.36     20/02/2015               Fix incorrect management of routing instance
    ' 1.2.9      16/08/2016               Support for storing routing instance configuration
    '*****************************************************************************************************************************
    Private Sub check_commandinthirdlevel(leaf_stmt As Boolean)
        '**check whether statement belongs to third level something like "host_name xxx" then check whether leaf_statement , how then we would have to go for checking end</end>
        ' but since ths is not the case witht he statments ending with <identfier> will then affect the logic.
        'If this statemnent is host_name xxx what should we do and since it is not leaf statemnent we would have to go down the statement and try to find an end statement


        '//search for <identifier> at the top level
        cmd_status = "Command Not Found"

        ' Matches word 3 as a prefix of commands3 commands under cmdindex(2) and cmdindex(1).
        ' Exactly one match proceeds. No match falls back to the identifier rows. Two or more
        ' matches, such as an abbreviation shared by two keywords, is ambiguous.
        Dim thirdlevel As String
        Dim command_withfourthlev As String
        Dim readerthirdlev As OleDbDataReader
        Dim queryforinden4thlev As String
        Dim query As String
        Dim NumberOfVariables As Integer
        Dim identfier As String
        Dim partcount As Integer
        Dim inden_syntax As String

        '//search for <identifier> at the top level
        command_withfourthlev = Replace(cmd_typed_split(3), "'", "''") & "%"
        query = "SELECT * From commands3 " &
                           "WHERE commands3.command like '" & command_withfourthlev & "' and " & "ref in(SELECT commands2.cmd_index  From commands2 " &
                           "WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 " &
                           "where commands1.cmd_index like '" & cmdindex(1) & "')) "

        '//if leaf statement then no need to go in to 4th level just run thorugh more than one part and try to identify and fit a command

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Only edit on a leaf statement is refused; every other verb, and edit on a non-leaf,
            ' is checked.
            Dim cmd As OleDbCommand = New OleDbCommand(query, con)
            readerthirdlev = cmd.ExecuteReader()
            ' Counting every row is what separates a unique prefix match from an ambiguous one.
            NumberOfVariables = 0
            '//there should be only one variable/row for correct statement 
            While (readerthirdlev.Read = True)
                NumberOfVariables = NumberOfVariables + 1
            End While
            readerthirdlev.Close()
            '//there is no any instance of the the first word of the command statement
            If NumberOfVariables = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                '//If 4th level exists there is posibility that variable exists ther for command traverse can enter the 4th level 
                'only if the <identifier> in 3rd level matches
                checkfor_anglebracfor_thirdlevel()
                Exit Sub
            ElseIf NumberOfVariables >= 2 Then
                cmd_status = "Ambigiuos Command"
                Exit Sub
            ElseIf NumberOfVariables = 1 Then
                cmd_status = ""
                ' The query runs a second time because the counting loop consumed the forward-only
                ' reader.
                Dim cmd1 As OleDbCommand = New OleDbCommand(query, con)
                readerthirdlev = cmd1.ExecuteReader()
                Try
                readerthirdlev.Read()
                ' Stores the full keyword from the table, so an abbreviated typed word is recorded
                ' in expanded form.
                commands(2) = CStr(readerthirdlev("command"))
                ' where should we store this command
                cmd_smae_hier(2) = CBool(readerthirdlev("nextcmd_same_hierarchy"))
                blnLeafStmt(2) = CBool(readerthirdlev("leaf_stmt"))
                cmdindex(3) = CInt(readerthirdlev("cmd_index"))
                '**************************************************
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                For j = 0 To UBound(routvbles, 1)
                    routvbles(j) = ""
                Next
                find_rout_vbles(query)
                ' Path key for the write: word 1, plus word 2 when cmd_smae_hier(0) is set or the
                ' commands2 row is not a leaf. For "set a b c" the key is "a b" or "a", and the
                ' value is "c".
                thirdlevel = cmd_typed_split(1)
                If cmd_smae_hier(0) Or blnLeafStmt(1) = False Then
                    thirdlevel = thirdlevel & " " & cmd_typed_split(2)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, thirdlevel, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, thirdlevel, cmd_typed_split(3))
                End If

                ' More than four words and a next level: the commands4 checks take over the status
                ' from here.
                If readerthirdlev("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    cmdindex(3) = CInt(readerthirdlev("cmd_index"))
                    leaf_stmt = CBool(readerthirdlev("leaf_stmt"))
                    check_commandinfourthlevel(leaf_stmt)
                    Exit Sub
                ElseIf readerthirdlev("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    ' Words remain beyond a statement that has no next level.
                    cmd_status = "Command Not Found"
                    Exit Sub
                ElseIf readerthirdlev("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    ' Exactly four words and no next level: the statement is complete, except that
                    ' edit cannot enter a leaf.
                    If cmd_typed_split(0) = "edit" And readerthirdlev("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                        Exit Sub
                    End If

                    cmd_status = ""
                    ' check on existence of the global management of banking
                    'should the same banking management happen(at least within the else conditrion of the  cmd_smae_hier(2) = 0)
                    '***************************************************************************************************************
                    If cmd_smae_hier(1) = True And blnLeafStmt(1) = False Then
                        ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                    ElseIf cmd_smae_hier(1) = False And cmd_smae_hier(0) = False And blnLeafStmt(1) = False Then
                        ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                    End If

                    ' The same path and value are recorded again, built with the key rule above.
                    For j = 0 To UBound(routvbles, 1)
                        routvbles(j) = ""
                    Next
                    find_rout_vbles(query)
                    thirdlevel = cmd_typed_split(1)
                    If cmd_smae_hier(0) Or blnLeafStmt(1) = False Then
                        thirdlevel = thirdlevel & " " & cmd_typed_split(2)
                    End If
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, thirdlevel, cmd_typed_split(3)) = False Then
                            statementpathcheck = False
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, thirdlevel, cmd_typed_split(3))
                    End If
                    Exit Sub
                ElseIf readerthirdlev("nextlevel") = True And UBound(cmd_typed_split, 1) = 3 Then
                    ' Exactly four words but a next level exists: incomplete unless commands4
                    ' holds an end_cmd child for this row.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = CBool(readerthirdlev("leaf_stmt"))
                    Dim nxtcmdher As Boolean
                    nxtcmdher = CBool(readerthirdlev("nextcmd_same_hierarchy"))
                    checkfor_endcommandin_fourthlevel(leaf_stmt, nxtcmdher)
                End If
                Finally
                    readerthirdlev.Close()
                End Try
            End If
        Else
            ' The verb is edit and the level-2 row is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If

    End Sub

    '******************************************************************************************************************************
    'Description: This method will search for an <identifier> in the third level and if it matches then it will determine
    '             whether fourth level exists.
    '*****************************************************************************************************************************
    Private Sub checkfor_anglebracfor_thirdlevel()
        ' Fallback used when word 3 matches no commands3 keyword. It tries each identifier row
        ' under the same parents. The caller has already set the syntax-error status, which
        ' remains when no row accepts word 3.
        Dim identfier As String
        Dim ident_syntax As String
        Dim bracket_index As String = "<%"
        Dim readerthirdlev As OleDbDataReader
        Dim thirdlevel As String
        Dim leaf_stmt As Boolean

        '//search for <identifier> at the 3rd farther heirarchy
        Dim query As String = "SELECT * From commands3 " &
                           "WHERE commands3.command like '" & bracket_index & "' and " & "ref in(SELECT commands2.cmd_index  From commands2 " &
                           "WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 " &
                           "where commands1.cmd_index like '" & cmdindex(1) & "')) "
        Dim cmd As OleDbCommand = New OleDbCommand(query, con)
        readerthirdlev = cmd.ExecuteReader()
        Try
        While (readerthirdlev.Read = True)
            identfier = CStr(readerthirdlev("command"))
            ident_syntax = cmd_typed_split(3)
            If identfier_syntax_validate(identfier, ident_syntax) = True Then
                ' Stores the typed value, not the placeholder.
                commands(2) = cmd_typed_split(3)
                cmd_smae_hier(2) = CBool(readerthirdlev("nextcmd_same_hierarchy"))
                blnLeafStmt(2) = CBool(readerthirdlev("leaf_stmt"))
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                For j = 0 To UBound(routvbles, 1)
                    routvbles(j) = ""
                Next
                find_rout_vbles(query)
                thirdlevel = cmd_typed_split(1)
                If cmd_smae_hier(0) Or blnLeafStmt(1) = False Then
                    thirdlevel = thirdlevel & " " & cmd_typed_split(2)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, thirdlevel, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, thirdlevel, cmd_typed_split(3))
                End If

                ' At most four words with a next level: incomplete unless commands4 holds an
                ' end_cmd child.
                If readerthirdlev("nextlevel") = True And UBound(cmd_typed_split, 1) <= 3 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(3) = CInt(readerthirdlev("cmd_index"))
                    leaf_stmt = CBool(readerthirdlev("leaf_stmt"))
                    Dim nxtcmdher As Boolean = CBool(readerthirdlev("nextcmd_same_hierarchy"))
                    checkfor_endcommandin_fourthlevel(leaf_stmt, nxtcmdher)
                    Exit Sub
                ElseIf readerthirdlev("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    ' No next level but more words remain, so the syntax-error status stays.
                    Exit While
                ElseIf readerthirdlev("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    cmd_status = ""
                    Exit Sub
                ElseIf readerthirdlev("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    ' This is cleared, but check_commandinfourthlevel below resets the status on
                    ' entry.
                    cmd_status = ""
                End If
                If readerthirdlev("nextlevel") = True Then
                    cmdindex(3) = CInt(readerthirdlev("cmd_index"))
                    leaf_stmt = CBool(readerthirdlev("leaf_stmt"))
                    check_commandinfourthlevel(leaf_stmt)
                    Exit While
                End If
            End If
        End While
        Finally
            readerthirdlev.Close()
        End Try

    End Sub

    '****************************************************************************************************************************************
    'Description: This method will check whether an end statement exists in the fourth level.
    '*****************************************************************************************************************************
    ' Ver        Date       PR/CR          Comments
    ' 1.1.27    02/02/2015                 Initial Implementation 
    ' 1.1.37    27/02/2015                 Change command name to check statement validity
    ' 1.2.9     16/08/2016                 Support for storing routing instance configuration
    '*****************************************************************************************************************************
    Private Sub checkfor_endcommandin_fourthlevel(leafstmt As Boolean, nxtcmdher As Boolean)
        ' Looks for an end_cmd child of the commands3 row cmdindex(3). If one exists, the
        ' statement is complete and is recorded. If not, the caller's "Incomplete Command" stands
        ' unless the level-3 flags passed in replace or clear it.
        Dim ender As String = "end_cmd"
        Dim identfier As String
        Dim queryendcmd As String

        '//3rd level index should be directly passed to obtain the end prompt for the 3rd level for direct statements
        '//2nd level index shoud be directly passed to obtain the end prompt for the second level
        '//what about this situation where end statement is not available in the 4th level but needs taking in to consoideration
        ' in a situation loke set sh/co/acc <%>  end stmt could be in third level, fifth level, 4th level since set sh/co/acc is Line sharing it is not included in the
        ' 4th level command statement in the db(acc_mngt??)

        queryendcmd = "SELECT * From commands4 " &
                          "WHERE commands4.command like '" & ender & "' and ref in(SELECT commands3.cmd_index From commands3 " &
                          "WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 " &
                          "WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 " &
                          "where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        Dim cmd2 As OleDbCommand = New OleDbCommand(queryendcmd, con)
        Dim reader As OleDbDataReader = cmd2.ExecuteReader()

        If reader.HasRows = True Then
            reader.Close()
            cmd_status = ""
            For j = 0 To UBound(routvbles, 1)
                routvbles(j) = ""
            Next
            find_rout_vbles(queryendcmd)
            ' Uses the same path key rule as check_commandinthirdlevel.
            identfier = cmd_typed_split(1)
            If cmd_smae_hier(0) Or blnLeafStmt(1) = False Then
                identfier = identfier & " " & cmd_typed_split(2)
            End If
            'rename<new name> should be checked for correct status
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' rename and annotate pass word 3 as the value; other verbs record the path with
                ' an empty value.
                If config_rename_check(routvbles, identfier, cmd_typed_split(3)) = False Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else
                config_modify(routvbles, identfier, "")
                Exit Sub
            End If

        Else
            reader.Close()
            If cmd_typed_split(0) = "edit" And leafstmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If

    End Sub

    '******************************************************************************************************************************
    'Description: This method will check whether command belongs to fourth level and if it is then it will determine
    '             whether fifth level exists.
    '*****************************************************************************************************************************
    ' Ver        Date       PR/CR          Comments
    ' 1.1.22     26/12/2014                Added code to determine status msg of command for set keyword
    ' 1.1.26     27/01/2015                Include staement checking logic for "edit" and "set" keywords
    ' 1.1.27     02/02/2015                Edit and rename support for command hierarchy
    ' 1.1.36     20/02/2015                Fix incorrect management of routing instance
    ' 1.1.37     27/02/2015                Change command name to check statement validity
    ' 1.2.9      16/08/2016                Support for storing routing instance configuration
    '*****************************************************************************************************************************
    Private Sub check_commandinfourthlevel(leaf_stmt As Boolean)
        ' Matches word 4 as a prefix of commands4 commands under cmdindex(3), cmdindex(2) and
        ' cmdindex(1). The branches mirror check_commandinthirdlevel one level deeper and hand off
        ' to the fifth-level methods.
        Dim bracket_index As String = "<%"
        Dim numberofcmndparts As Integer

        '***********************************************
        '//search for <identifier> at the fifth level
        Dim command_withfifthlev As String = Replace(cmd_typed_split(4), "'", "''") & "%"
        cmd_status = "Command Not Found"
        'If 4th level is not leaf statemnt then search for an<identifier> in level 5
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim identifadderlevelcheck As String
            Dim queryforthidentifier4thlev As String
            '//instead if fourth being there check for the existence of an end</> should there be some provision like this???
            queryforthidentifier4thlev = "SELECT * From commands4 " &
                                                 "WHERE commands4.command like '" & command_withfifthlev & "' and ref in(SELECT commands3.cmd_index From commands3 " &
                                                 "WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 " &
                                                 "WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 " &
                                                 "where commands1.cmd_index like '" & cmdindex(1) & "'))) "

            '//****************************************
            Dim cmd As OleDbCommand = New OleDbCommand(queryforthidentifier4thlev, con)
            Dim reader As OleDbDataReader
            reader = cmd.ExecuteReader()
            'number of parts
            numberofcmndparts = 0
            While (reader.Read = True)
                numberofcmndparts = numberofcmndparts + 1
            End While
            reader.Close()
            '//up continue with edit wrt to if rows are zero and if rows are greater than 1
            If numberofcmndparts = 0 Then
                ' No keyword matched, so identifier rows at commands4 are tried with the
                ' syntax-error status already set.
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_fourthlevel()
                Exit Sub
            ElseIf numberofcmndparts >= 2 Then
                cmd_status = "Ambigiuos Command"
                Exit Sub

            ElseIf numberofcmndparts = 1 Then
                ' The query runs again because counting consumed the forward-only reader.
                Dim cmd1 As OleDbCommand = New OleDbCommand(queryforthidentifier4thlev, con)
                reader = cmd1.ExecuteReader()
                Try
                reader.Read()

                cmd_status = ""
                commands(3) = reader("command")
                'where should we store this command
                cmd_smae_hier(3) = CBool(reader("nextcmd_same_hierarchy"))
                blnLeafStmt(3) = CBool(reader("leaf_stmt"))
                '*************************************************************
                cmdindex(4) = CInt(reader("cmd_index"))
                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                For j = 0 To UBound(routvbles, 1)
                    routvbles(j) = ""
                Next
                find_rout_vbles(queryforthidentifier4thlev)
                ' Path key: words 1 and 2, plus word 3 when the commands2 row shares hierarchy or
                ' the commands3 row is not a leaf. For "set a b c d" the key is "a b c" or "a b",
                ' and the value is "d".
                identifadderlevelcheck = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) Or blnLeafStmt(2) = False Then
                    identifadderlevelcheck = identifadderlevelcheck & " " & cmd_typed_split(3)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, identifadderlevelcheck, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, identifadderlevelcheck, cmd_typed_split(4))
                End If


                ' More than five words and a next level: the fifth-level check takes over the
                ' status.
                If reader("nextlevel") = True And UBound(cmd_typed_split, 1) > 4 Then
                    cmdindex(4) = CInt(reader("cmd_index"))
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    check_commandinfifthlevel(leaf_stmt)
                    Exit Sub
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split, 1) >= 5 Then
                    ' Words remain beyond a statement that has no next level.
                    cmd_status = "Command Not Found"
                    Exit Sub
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split, 1) = 4 Then
                    ' Exactly five words and no next level: the statement is complete, except that
                    ' edit cannot enter a leaf.
                    If cmd_typed_split(0) = "edit" And reader("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                        Exit Sub
                    End If
                    cmd_status = ""
                    ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                    For j = 0 To UBound(routvbles, 1)
                        routvbles(j) = ""
                    Next
                    find_rout_vbles(queryforthidentifier4thlev)
                    identifadderlevelcheck = cmd_typed_split(1) & " " & cmd_typed_split(2)
                    If cmd_smae_hier(1) Or blnLeafStmt(2) = False Then
                        identifadderlevelcheck = identifadderlevelcheck & " " & cmd_typed_split(3)
                    End If
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, identifadderlevelcheck, cmd_typed_split(4)) = False Then
                            statementpathcheck = False
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, identifadderlevelcheck, cmd_typed_split(4))
                        Exit Sub
                    End If
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split, 1) = 4 Then
                    ' Exactly five words but a next level exists: incomplete unless the fifth
                    ' level holds an end command.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    Dim nxtcmdher As Boolean
                    nxtcmdher = CBool(reader("nextcmd_same_hierarchy"))
                    checkfor_endcommandin_fifthlevel(leaf_stmt, nxtcmdher)
                End If
                Finally
                    reader.Close()
                End Try

            End If
        Else

            ' The verb is edit and the commands3 row is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"

            Exit Sub
        End If

    End Sub

End Class
