' Resolves the seventh to ninth words of a command line that ends in a help request typed with no
' space before it. It walks command tables commands7 to commands9, where each row's ref points at
' the cmd_index of its parent row one table up. Each level first matches the typed word as a
' prefix. One match records the full keyword and moves one level deeper, several matches on the
' last word are all listed, and no match falls to the anglebrac routine for that level, which
' tests rows whose command starts with "<". All routines share module state: the tokens in
' cmd_typed_split, chosen row ids in cmdindex, resolved words in commands, and the growing help
' text in cmd_help.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modsim
	
	''' <summary>
	''' Tests the seventh word (cmd_typed_split(7)) against the value rows of commands7 under the
	''' parent path in cmdindex(1) to cmdindex(6). Those entries must already be set.
	''' </summary>
	Private Sub anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
		Dim cmd1 As System.Data.OleDb.OleDbCommand
		Dim rdr As System.Data.OleDb.OleDbDataReader
		
		Dim cmd As String
		' The pattern "<%" keeps only rows whose command text begins with "<", so keyword rows are
		' left out.
		cmd = "<%"
		' A row qualifies only if its ref is cmdindex(6), that row's ref is cmdindex(5), and so on
		' up to cmdindex(1). The like tests carry no wildcard, so each one acts as an exact match
		' on the stored index.
		cmd1 = New System.Data.OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & cmd & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "')))))) ", Connection)
		rdr = cmd1.ExecuteReader
		While rdr.Read
			' identfier_syntax_validate decides whether the typed word fits the row's pattern. The
			' first row it accepts is used, and Exit While stops the loop there.
			If identfier_syntax_validate(rdr.Item("command"), cmd_typed_split(7)) Then
				' Stores the word exactly as typed rather than the row's command text, since a
				' value has no fixed spelling.
				commands(6) = cmd_typed_split(7)
				' Descends only when the row has children and an eighth word was typed. The row's
				' leaf_stmt is passed down so level 8 can skip leaf paths under edit.
				If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
					cmdindex(7) = rdr.Item("cmd_index")
					check_help_commandineighthlevel_withoutspace(rdr.Item("leaf_stmt"))
				End If
				' Help is added here only when the seventh word is the last token, meaning the
				' help request came right after it.
				If UBound(cmd_typed_split) = 7 Then
					' Leaf rows are hidden only when the first word is "edit". Any other first
					' word shows them.
					If rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
						If rdr.Item("command") = "end_cmd" Then
							cmd_help = cmd_help & vbCrLf & "carriage return"
						Else
							cmd_help = cmd_help & vbCrLf & rdr.Item("command")
						End If
						' Pads the help line to column 40 before the description. A 6-character
						' command such as "<name>" gets 34 spaces. A command longer than 40
						' characters would make Space raise an ArgumentException.
						cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
					End If
				End If
				If rdr.Item("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
				End If
				Exit While
			End If
		End While
		rdr.Close()
	End Sub
	
	''' <summary>
	''' Resolves the eighth word by prefix against commands8, using cmdindex(1) to cmdindex(7) as
	''' the parent path.
	''' </summary>
	Private Sub check_help_commandineighthlevel_withoutspace(ByVal leaf_stmt As Boolean)
		Dim stm As String
		Dim stmnt As String
		Dim rdr As System.Data.OleDb.OleDbDataReader
		Dim cmd1 As System.Data.OleDb.OleDbCommand
		Dim validCommands As Integer
		
		' Appending "%" makes the typed word a prefix pattern, so "ad" matches every level-8
		' keyword starting with "ad".
		stm = cmd_typed_split(8) & "%"
		' need to check for leaf statement
		If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
			' Reached only when the parent is not a leaf or the first word is not "edit".
			' Otherwise nothing is added for this level.
			stmnt = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
			
			cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
			' The typed prefix is bound to the positional ? parameter, while the parent indexes
			' are written into the SQL text.
			cmd1.Parameters.AddWithValue("@command", stm)
			' The forward-only reader gives no row count, so this first pass only counts rows. The
			' query is then run again in whichever branch needs the row data.
			rdr = cmd1.ExecuteReader ' uses datareader to know how many strings are returned.
			While rdr.Read
				validCommands = validCommands + 1
			End While
			
			rdr.Close()
			If validCommands = 0 Then ' help entered. This checks to see if there is an command level without an spaces
				' No keyword begins with the word, so it is next tried as a value for a "<" row at
				' this level.
				anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
			ElseIf validCommands >= 2 Then
				' Two or more matches make the word ambiguous. They are all listed only when it is
				' the last token; if more words follow, nothing is done. For example, "ad"
				' matching "address" and "admin" yields two help lines.
				If UBound(cmd_typed_split) = 8 Then
					cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
					cmd1.Parameters.AddWithValue("@command", stm)
					rdr = cmd1.ExecuteReader
					Do While rdr.Read
						If rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
							If rdr.Item("command") = "end_cmd" Then
								cmd_help = cmd_help & vbCrLf & "carriage return"
							Else
								cmd_help = cmd_help & vbCrLf & rdr.Item("command")
							End If
							cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
						End If
					Loop 
					rdr.Close()
				ElseIf UBound(cmd_typed_split) > 8 Then
				End If
			ElseIf validCommands = 1 Then ' if there is only one match
				cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
				cmd1.Parameters.AddWithValue("@command", stm)
				rdr = cmd1.ExecuteReader
				rdr.Read()
				' A unique prefix is completed to the stored keyword, so a typed "addr" is kept as
				' "address".
				commands(7) = rdr.Item("command") ' command typed in
				' cmdindex(8) is set before branching so the ninth-level query can build its
				' parent chain from it.
				cmdindex(8) = rdr.Item("cmd_index")
				If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
					cmdindex(8) = rdr.Item("cmd_index")
					leaf_stmt = rdr.Item("leaf_stmt")
					' The leaf_stmt of the matched row replaces the parameter so the next level
					' applies the edit rule to this row.
					check_help_commandinninethlevel_withoutspace(leaf_stmt)
				ElseIf (rdr.Item("nextlevel") = False And UBound(cmd_typed_split) > 8) Then
				ElseIf UBound(cmd_typed_split) = 8 Then
					' The eighth word is the last token, so the single match alone becomes the
					' help line.
					If (rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
						If rdr.Item("command") = "end_cmd" Then
							cmd_help = cmd_help & vbCrLf & "carriage return"
						Else
							cmd_help = cmd_help & vbCrLf & rdr.Item("command")
						End If
						cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
					End If
				End If
				rdr.Close()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same steps as the seventh-level value check, but one level down. It tests cmd_typed_split(8)
	''' against "&lt;" rows of commands8, stores the typed word in commands(7), and hands on to the
	''' ninth level.
	''' </summary>
	Private Sub anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
		Dim cmd1 As System.Data.OleDb.OleDbCommand
		Dim rdr As System.Data.OleDb.OleDbDataReader
		
		Dim cmd As String
		cmd = "<%"
		' The chain gains a commands7 link, so cmdindex(7) must be set by the caller.
		cmd1 = New System.Data.OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & cmd & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "'))))))) ", Connection)
		rdr = cmd1.ExecuteReader
		' Only the first accepted placeholder row sets commands(7) and adds its help line.
		While rdr.Read
			If identfier_syntax_validate(rdr.Item("command"), cmd_typed_split(8)) Then
				commands(7) = cmd_typed_split(8)
				If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
					cmdindex(8) = rdr.Item("cmd_index")
					' The row's leaf_stmt is passed straight through, so the ninth level can apply
					' the edit rule.
					check_help_commandinninethlevel_withoutspace(rdr.Item("leaf_stmt"))
				End If
				If UBound(cmd_typed_split) = 8 Then
					If rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
						If rdr.Item("command") = "end_cmd" Then
							cmd_help = cmd_help & vbCrLf & "carriage return"
						Else
							cmd_help = cmd_help & vbCrLf & rdr.Item("command")
						End If
						cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
					End If
				End If
				If rdr.Item("nextlevel") = False And UBound(cmd_typed_split) > 8 Then
				End If
				Exit While
			End If
		End While
		rdr.Close()
	End Sub
	
	''' <summary>
	''' Resolves the ninth word by prefix against commands9, with cmdindex(1) to cmdindex(8) as the
	''' parent path. A unique match with further words passes control to
	''' check_help_commandintenthlevel_withoutspace.
	''' </summary>
	Private Sub check_help_commandinninethlevel_withoutspace(ByVal leaf_stmt As Boolean)
		Dim stm As String
		stm = cmd_typed_split(9) & "%"
		Dim cmd1 As System.Data.OleDb.OleDbCommand
		Dim rdr As System.Data.OleDb.OleDbDataReader
		Dim stmnt As String
		Dim validCommands As Integer
		validCommands = 0
		' need to check for leaf statement
		If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
			' Eight nested IN subqueries tie the candidate row to the full chosen path from
			' commands8 back to commands1.
			stmnt = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
			cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
			cmd1.Parameters.AddWithValue("@command", stm)
			rdr = cmd1.ExecuteReader ' uses datareader to know how many strings are returned.
			While rdr.Read
				validCommands = validCommands + 1
			End While
			
			rdr.Close()
			If validCommands = 0 Then ' help entered. This checks to see if there is an command level without an spaces
				' No keyword starts with the ninth word, so it is tried as a value for a "<" row
				' in commands9.
				anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
				
			ElseIf validCommands >= 2 Then
				' As at level 8, ambiguous matches are listed only when the ninth word is last.
				If UBound(cmd_typed_split) = 9 Then
					cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
					cmd1.Parameters.AddWithValue("@command", stm)
					rdr = cmd1.ExecuteReader
					Do While rdr.Read
						If rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
							If rdr.Item("command") = "end_cmd" Then
								cmd_help = cmd_help & vbCrLf & "carriage return"
							Else
								cmd_help = cmd_help & vbCrLf & rdr.Item("command")
							End If
							cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
						End If
					Loop 
					rdr.Close()
				ElseIf UBound(cmd_typed_split) > 9 Then
				End If
			ElseIf validCommands = 1 Then ' if there is only one match
				cmd1 = New System.Data.OleDb.OleDbCommand(stmnt, Connection)
				cmd1.Parameters.AddWithValue("@command", stm)
				rdr = cmd1.ExecuteReader
				rdr.Read()
				' The unique match completes the ninth word into commands(8), and cmdindex(9)
				' records its row for the tenth-level query.
				commands(8) = rdr.Item("command") ' command typed in
				cmdindex(9) = rdr.Item("cmd_index")
				If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
					cmdindex(9) = rdr.Item("cmd_index")
					leaf_stmt = rdr.Item("leaf_stmt")
					check_help_commandintenthlevel_withoutspace(leaf_stmt)
				ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
				ElseIf UBound(cmd_typed_split) = 9 Then
					' The ninth word is the last token, so this match's line is added unless it is
					' a leaf under edit.
					If (rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
						If rdr.Item("command") = "end_cmd" Then
							cmd_help = cmd_help & vbCrLf & "carriage return"
						Else
							cmd_help = cmd_help & vbCrLf & rdr.Item("command")
						End If
						cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
					End If
				End If
				rdr.Close()
			End If
		End If
	End Sub
	
	
	
	''' <summary>
	''' Value check for the ninth word against "&lt;" rows of commands9. An accepted row stores the
	''' typed word in commands(8) and either goes on to the tenth level or adds its help line when
	''' the word is last.
	''' </summary>
	Private Sub anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
		Dim cmd1 As System.Data.OleDb.OleDbCommand
		Dim rdr As System.Data.OleDb.OleDbDataReader
		
		Dim cmd As String
		cmd = "<%"
		cmd1 = New System.Data.OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & cmd & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & CStr(cmdindex(8)) & "' and ref in (SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & CStr(cmdindex(7)) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & CStr(cmdindex(6)) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & CStr(cmdindex(5)) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & CStr(cmdindex(4)) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & CStr(cmdindex(3)) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "')))))))) ", Connection)
		rdr = cmd1.ExecuteReader
		While rdr.Read
			If identfier_syntax_validate(rdr.Item("command"), cmd_typed_split(9)) Then
				commands(8) = cmd_typed_split(9)
				If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
					cmdindex(9) = rdr.Item("cmd_index")
					' cmdindex(9) is set just above so the tenth-level routine can extend the
					' parent chain.
					check_help_commandintenthlevel_withoutspace(rdr.Item("leaf_stmt"))
				End If
				If UBound(cmd_typed_split) = 9 Then
					If rdr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
						If rdr.Item("command") = "end_cmd" Then
							cmd_help = cmd_help & vbCrLf & "carriage return"
						Else
							cmd_help = cmd_help & vbCrLf & rdr.Item("command")
						End If
						cmd_help = cmd_help & Space(40 - Len(rdr.Item("command"))) & rdr.Item("command_desc")
					End If
				End If
				If rdr.Item("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
				End If
				Exit While
			End If
		End While
		rdr.Close()
	End Sub
End Module
