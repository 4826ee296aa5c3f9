' Resolves the tenth typed token of a configuration command against a ten-level command hierarchy
' held in database tables, and handles end-of-block lookups at levels nine and ten. Each lookup
' uses nested IN subqueries that tie a commands10 or commands9 row back to commands1 through the
' cmdindex values chosen at earlier levels. Results go into shared form state: cmd_status, the
' commands, cmd_smae_hier and blnLeafStmt arrays, and routvbles, which is filled from the matched
' row's routvar columns. Once a row matches, the typed tokens form a hierarchy path. For rename
' and annotate that path is checked against the jconfig_tmp.jcf file; for other verbs it is passed
' to config_modify. Placeholder rows beginning with "<" are tried only after no keyword row
' matches.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class frmswitchsim
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Matches cmd_typed_split(10) against the level-ten children of the path already resolved in
	''' cmdindex(1..9). Exactly one match is needed to accept it; zero matches fall back to
	''' placeholder identifiers, and two or more are reported as ambiguous.
	''' </summary>
	Private Sub check_commandintenthlevel(ByVal leaf_stmt As Boolean)
		Dim strsql As String
		Dim ident_string As String
        Dim rs_cmd_readr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim cntr As Integer
		Dim cmd_smae_syntax As String
		
		' Single quotes are doubled so the token can sit inside the SQL literal. The trailing %
		' makes this a prefix match: typed "ab" becomes "ab%", which matches both "abc" and "abd"
		' and gives a count of 2.
		ident_string = Replace(cmd_typed_split(10), "'", "''") & "%"
		
		cmd_status = "Command Not Found"

		' With the Or, the lookup is skipped only when leaf_stmt is True and the verb is edit;
		' that case gets the hierarchy error in the Else branch.
		If leaf_stmt = False Or StrComp(cmd_typed_split(0), "edit") <> 0 Then
			
			' Each nested subquery keeps only rows whose ref points at the cmd_index chosen one
			' level up, so a keyword is found only under the exact path typed so far.
			strsql = "SELECT * From commands10 WHERE commands10.command like '" & ident_string & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & CStr(cmdindex(9)) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & CStr(cmdindex(8)) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "'))))))))) "
            cmd = New OleDbCommand(strsql, con)
			rs_cmd_readr = cmd.ExecuteReader
			
			' OleDbDataReader is forward-only and gives no row count, so rows are counted by
			' reading them all; the matched row is fetched again below.
			cntr = 0
			Do While rs_cmd_readr.Read
				cntr = cntr + 1
			Loop 
			rs_cmd_readr.Close()
			
			If cntr = 0 Then
				cmd_status = "syntax error, expecting <identifier>."
				' The placeholder search may overwrite the syntax-error status set just above if a
				' placeholder accepts the token.
				checkfor_anglebracfor_tenthlevel()
			ElseIf cntr >= 2 Then 
				cmd_status = "Ambigiuos Command"
			ElseIf cntr = 1 Then 
				cmd_status = ""
                ' The first reader was used up by counting and then closed, so the same query is
                ' run again to read its single row.
                cmd = New OleDbCommand(strsql, con)
                rs_cmd_readr = cmd.ExecuteReader
				rs_cmd_readr.Read()
				commands(9) = rs_cmd_readr("command")
				cmd_smae_hier(9) = rs_cmd_readr("nextcmd_same_hierarchy")
				blnLeafStmt(9) = rs_cmd_readr("leaf_stmt")
				rs_cmd_readr.Close()
				
				'Check for edit encloses itself
				ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
				
				Dim i As Integer
				' Every slot is cleared, including any past the four that find_rout_vbles fills.
				For i = 0 To UBound(routvbles)
                    routvbles(i) = "" 'Added due to ping command(because output of this command is changing)
				Next 
				find_rout_vbles(strsql)
				' Token 0 is the verb, so the path starts at token 1. Token 9 is added only when
				' the flags for the levels above allow a statement to end without an explicit end.
				' Token 10 is passed separately as the value.
				cmd_smae_syntax = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
				If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
					'can be ending without typing end for leaf statement a statement within same hierarchy
					cmd_smae_syntax = cmd_smae_syntax & " " & cmd_typed_split(9)
				End If
				' rename and annotate only check that the value exists in the config file; a
				' failed check clears statementpathcheck for the caller. A passing check leaves
				' statementpathcheck unchanged.
				If StrComp(cmd_typed_split(0), "rename") = 0 Or StrComp(cmd_typed_split(0), "annotate") = 0 Then
					If config_rename_check(routvbles, cmd_smae_syntax, cmd_typed_split(10)) = False Then
						statementpathcheck = False
						Exit Sub
					End If
				Else
					config_modify(routvbles, cmd_smae_syntax, cmd_typed_split(10))
                    Exit Sub
				End If
			End If 
		Else
			' Reached only when leaf_stmt is True and the verb is edit, because a leaf statement
			' cannot be entered as a hierarchy.
			cmd_status = "Synatx error,cannot move to that hiererchy"
		End If 
	End Sub

	''' <summary>
	''' Tries every level-ten placeholder row under the current path and accepts the typed token if
	''' identfier_syntax_validate passes it. cmd_status is then chosen from the row's nextlevel flag
	''' and from how many tokens follow index 10.
	''' </summary>
	Private Sub checkfor_anglebracfor_tenthlevel()
      
        Dim rs_cmd_readr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strsql As String
        Dim ident_string As String
		Dim obtained_identifier_syntax As String
		Dim user_typed_identifier As String
		Dim cmd_smae_syntax As String
		
		' "<%" selects every row whose command starts with "<", which are the placeholder entries
		' such as <name>.
		ident_string = "<%"
		
		strsql = "SELECT * From commands10 WHERE commands10.command like '" & ident_string & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & CStr(cmdindex(9)) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & CStr(cmdindex(8)) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "'))))))))) "
        cmd = New OleDbCommand(strsql, con)
        rs_cmd_readr = cmd.ExecuteReader
		
		While rs_cmd_readr.Read
			obtained_identifier_syntax = rs_cmd_readr("command")
			user_typed_identifier = cmd_typed_split(10)
			' Several placeholders can exist under one path, so rows that fail validation are
			' skipped and the loop moves on to the next candidate.
			If identfier_syntax_validate(obtained_identifier_syntax, user_typed_identifier) = True Then 
				' The text the user typed is stored rather than the placeholder pattern, so later
				' levels see the real identifier.
				commands(9) = cmd_typed_split(10)
				cmd_smae_hier(9) = rs_cmd_readr("nextcmd_same_hierarchy")
				blnLeafStmt(9) = rs_cmd_readr("leaf_stmt")
				ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
				
				Dim i As Integer
				For i = 0 To UBound(routvbles)
                    routvbles(i) = "" 'Added due to ping command(because output of this command is changing)
				Next 
				
                ' The routvar columns are read from the current row instead of through
                ' find_rout_vbles. Rerunning the query would return the first placeholder row, not
                ' necessarily the one that validated.
                routvbles(0) = VB.IIf(IsDBNull(rs_cmd_readr("routvar1")) = True, "", rs_cmd_readr("routvar1"))
                routvbles(1) = VB.IIf(IsDBNull(rs_cmd_readr("routvar2")) = True, "", rs_cmd_readr("routvar2"))
                routvbles(2) = VB.IIf(IsDBNull(rs_cmd_readr("routvar3")) = True, "", rs_cmd_readr("routvar3"))
                routvbles(3) = VB.IIf(IsDBNull(rs_cmd_readr("routvar4")) = True, "", rs_cmd_readr("routvar4"))
				
				cmd_smae_syntax = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
				If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
					'can be ending without typing end for leaf statement a statement within same hierarchy
					cmd_smae_syntax = cmd_smae_syntax & " " & cmd_typed_split(9)
				End If
				If StrComp(cmd_typed_split(0), "rename") = 0 Or StrComp(cmd_typed_split(0), "annotate") = 0 Then
					If config_rename_check(routvbles, cmd_smae_syntax, cmd_typed_split(10)) = False Then
						statementpathcheck = False
						' The reader is still open inside the While loop, so it must be closed
						' before leaving early.
						rs_cmd_readr.Close()
						Exit Sub
					End If
				Else 
					config_modify(routvbles, cmd_smae_syntax, cmd_typed_split(10))
				End If 
				
				' UBound(cmd_typed_split) <= 10 means no token follows index 10. If the row has a
				' next level, the command is incomplete unless one of the exceptions below
				' applies.
				If rs_cmd_readr("nextlevel") = True And UBound(cmd_typed_split) <= 10 Then 
					
					cmd_status = "Incomplete Command"
					
					If StrComp(cmd_typed_split(0), "edit") = 0 And rs_cmd_readr("leaf_stmt") = True Then 
						cmd_status = "Synatx error,cannot move to that hiererchy"
					ElseIf rs_cmd_readr("nextcmd_same_hierarchy") = False And StrComp(cmd_typed_split(0), "set") <> 0 Then 
						'For leaf statement which does not have end(in set)
						cmd_status = ""
						Exit While
					End If 
				ElseIf rs_cmd_readr("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then 
					cmd_status = "Command Not Found"
					Exit While
				ElseIf rs_cmd_readr("nextlevel") = False And UBound(cmd_typed_split) = 10 Then 
					If StrComp(cmd_typed_split(0), "edit") = 0 And rs_cmd_readr("leaf_stmt") = True Then 
						cmd_status = "Synatx error,cannot move to that hiererchy"
						Exit While
					Else 
						cmd_status = ""
						Exit While
					End If 
				ElseIf rs_cmd_readr("nextlevel") = True And UBound(cmd_typed_split) > 10 Then 
					cmd_status = ""
				End If 
				
				
			End If 
		End While 
		rs_cmd_readr.Close()
		
	End Sub

	''' <summary>
	''' Looks for an end_cmd row under the level-nine path. If one exists, it applies the enclosing
	''' block's routvar values; otherwise the status is decided from the passed leaf and
	''' same-hierarchy flags.
	''' </summary>
	Private Sub checkfor_endcommandin_tenthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
       
        Dim rs_cmd_readr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strsql As String
        Dim ident_string As String
        Dim cmd_smae_syntax As String
		ident_string = "end_cmd"
		strsql = "SELECT * From commands10 WHERE commands10.command like '" & ident_string & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & CStr(cmdindex(9)) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & CStr(cmdindex(8)) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "'))))))))) "
        cmd = New OleDbCommand(strsql, con)
        rs_cmd_readr = cmd.ExecuteReader
		
		' HasRows is tested without reading. find_rout_vbles reruns the same query to fetch the
		' row's values.
		If rs_cmd_readr.HasRows = True Then 
			cmd_status = ""
			Dim i As Integer
			For i = 0 To UBound(routvbles)
                routvbles(i) = "" 'Added due to ping command(because output of this command is changing)
			Next 
			
            find_rout_vbles(strsql)
			
			
			' The path is one token shorter than in check_commandintenthlevel: tokens 1 to 7, plus
			' token 8 when the flags one level up allow it.
			cmd_smae_syntax = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
			If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
				'can be ending without typing end for leaf statement a statement within same hierarchy
				cmd_smae_syntax = cmd_smae_syntax & " " & cmd_typed_split(8)
			End If
			
			If StrComp(cmd_typed_split(0), "rename") = 0 Or StrComp(cmd_typed_split(0), "annotate") = 0 Then
				' No value is passed, so the check compares the stored value with an empty string.
				If config_rename_check(routvbles, cmd_smae_syntax) = False Then
					statementpathcheck = False
				End If
			Else 
				config_modify(routvbles, cmd_smae_syntax, "")
			End If 
			
		Else 
			' If neither condition holds, cmd_status keeps whatever the caller set before this
			' call.
			If StrComp(cmd_typed_split(0), "edit") = 0 And leaf_stmt = True Then 
				cmd_status = "Synatx error,cannot move to that hiererchy"
			ElseIf nxtcmdher = False And StrComp(cmd_typed_split(0), "set") <> 0 Then 
				cmd_status = ""
			End If 
		End If 
		rs_cmd_readr.Close()
	End Sub

	''' <summary>
	''' Ninth-level counterpart of checkfor_endcommandin_tenthlevel. Its subquery chain starts at
	''' commands9, and its path uses tokens 1 to 6, plus token 7 when allowed.
	''' </summary>
	Private Sub checkfor_endcommandin_ninethlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        
        Dim rs_cmd_readr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strsql As String
        Dim ident_string As String
        Dim cmd_smae_syntax As String
		ident_string = "end_cmd"
		strsql = "SELECT * From commands9 WHERE commands9.command like '" & ident_string & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & CStr(cmdindex(8)) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "' ))))))))"
        cmd = New OleDbCommand(strsql, con)
        rs_cmd_readr = cmd.ExecuteReader

		If rs_cmd_readr.HasRows = True Then 
			cmd_status = ""
			Dim i As Integer
			For i = 0 To UBound(routvbles)
                routvbles(i) = "" 'Added due to ping command(because output of this command is changing)
			Next 
			
            find_rout_vbles(strsql)
			
			cmd_smae_syntax = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
			If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
				'can be ending without typing end for leaf statement a statement within same hierarchy
				cmd_smae_syntax = cmd_smae_syntax & " " & cmd_typed_split(7)
			End If
			If StrComp(cmd_typed_split(0), "rename") = 0 Or StrComp(cmd_typed_split(0), "annotate") = 0 Then
				If config_rename_check(routvbles, cmd_smae_syntax) = False Then
					statementpathcheck = False
				End If
			Else 
				config_modify(routvbles, cmd_smae_syntax, "")
			End If 
			
			
		Else 
			If StrComp(cmd_typed_split(0), "edit") = 0 And leaf_stmt = True Then 
				cmd_status = "Synatx error,cannot move to that hiererchy"
			ElseIf nxtcmdher = False And StrComp(cmd_typed_split(0), "set") <> 0 Then 
				cmd_status = ""
			End If 
		End If 
		
		rs_cmd_readr.Close()
	End Sub

	''' <summary>
	''' Reruns the given query and copies routvar1 to routvar4 from its first row into
	''' routvbles(0..3), turning DBNull into an empty string.
	''' </summary>
	Public Sub find_rout_vbles(ByVal strsql As String)
        Dim cmd As OleDbCommand
		Dim rs As OleDbDataReader

        cmd = New OleDbCommand(strsql, con)
        rs = cmd.ExecuteReader
		' The result of Read is not checked. Every caller shown here first confirms a row exists,
		' through a count of 1 or HasRows.
		rs.Read()
		If VB.IIf(IsDBNull(rs("routvar1")) = True, "", rs("routvar1")) <> "" Then 
			routvbles(0) = rs("routvar1")
		Else 
			routvbles(0) = ""
		End If 
		If VB.IIf(IsDBNull(rs("routvar2")) = True, "", rs("routvar2")) <> "" Then 
			routvbles(1) = rs("routvar2")
		Else 
			routvbles(1) = ""
		End If 
		If VB.IIf(IsDBNull(rs("routvar3")) = True, "", rs("routvar3")) <> "" Then 
			routvbles(2) = rs("routvar3")
		Else 
			routvbles(2) = ""
		End If 
		If VB.IIf(IsDBNull(rs("routvar4")) = True, "", rs("routvar4")) <> "" Then 
			routvbles(3) = rs("routvar4")
		Else 
			routvbles(3) = ""
		End If 
		
		rs.Close()
	End Sub

	''' <summary>
	''' Scans the config file for the block named by search_string under the current device. Returns
	''' True only if the first listed variable that reaches that block has a value equal to
	''' router_vble_value.
	''' </summary>
	Public Function config_rename_check(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "") As Boolean
		Dim nest_level As Integer
		Dim blnfound As Boolean
		Dim begin_line As String
		Dim file_line As String
		Dim prev_hierarchy As String = ""
		Dim line_parts() As String
		Dim j As Integer
		Dim i As Integer
		Dim hierarchy_string As String
		Dim filenum As Integer = FreeFile()

		' Stays True, and is returned, when every entry in router_vbles is empty.
		blnfound = True
		begin_line = system_device
		begin_line = "Begin " & begin_line

		For i = 0 To UBound(router_vbles)
			If router_vbles(i) <> "" Then
				blnfound = False
				' The file is reopened for each non-empty variable, so each scan starts from the
				' top.
				FileOpen(filenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
				Do While Not EOF(filenum)
					file_line = LineInput(filenum)
					If file_line = begin_line Then
						Do While Not EOF(filenum)
							file_line = LineInput(filenum)
							If InStr(file_line, "Begin") <> 0 Then
								' Example: with prev_hierarchy "a", the line "Begin b" gives
								' hierarchy_string "a b". With no prev_hierarchy, "Begin a" gives
								' just "a".
								line_parts = Split(Trim(file_line), " ")
								If prev_hierarchy = "" Then
									hierarchy_string = line_parts(1)
									For j = 2 To UBound(line_parts)
										hierarchy_string = hierarchy_string & " " & line_parts(j)
									Next
								Else
									hierarchy_string = prev_hierarchy
									For j = 1 To UBound(line_parts)
										hierarchy_string = hierarchy_string & " " & line_parts(j)
									Next
								End If
								' A space is appended to both sides so whole words are matched.
								' For "a", "a " is found in "a b " but not in "ab c ". Only blocks
								' at nesting level 0 relative to the last matched block are
								' considered.
								If InStr(search_string & " ", hierarchy_string & " ") <> 0 And nest_level = 0 Then
									prev_hierarchy = hierarchy_string
									If StrComp(search_string, hierarchy_string, CompareMethod.Text) <> 0 Then
										' A block that is only a prefix of the path is entered,
										' and scanning continues with the next line of the inner
										' Do While loop.
										Continue Do
									End If
									' Walks the key = value lines of the matched block until the
									' variable's key is found.
									Do
										file_line = LineInput(filenum)
										If Not (InStr(file_line, "Begin") = 0 And InStr(file_line, "End") = 0) Then
											'reached another hierarchy without finding the variable
											blnfound = False
											FileClose(filenum)
											Return blnfound
										End If
										line_parts = Split(file_line, "=")
										line_parts(0) = Trim(line_parts(0))
									Loop While line_parts(0) <> router_vbles(i)
									' The trimmed text after "=" must equal the expected value
									' exactly for the check to pass.
									line_parts(1) = Trim(line_parts(1))
									If line_parts(1) = router_vble_value Then
										blnfound = True
									End If
									FileClose(filenum)
									Return blnfound
								End If
								' A block off the path raises nest_level so its inner Begin lines
								' are ignored until the matching End lines bring the level back
								' down.
								nest_level = nest_level + 1
							ElseIf InStr(file_line, "End") <> 0 Then
								nest_level = nest_level - 1
							End If
						Loop
					End If
				Loop
				FileClose(filenum)
			End If
		Next
		' Reached only when no hierarchy matched exactly. The result is then False if any variable
		' was non-empty.
		Return blnfound
	End Function
End Class
