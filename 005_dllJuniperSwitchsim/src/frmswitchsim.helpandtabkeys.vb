' Builds the context help for a simulated switch command line kept in the txtconsole text box: one
' routine answers a '?' key with a list of possible completions, and the other completes the
' current word on Tab or Space. Both take the last console line, strip the prompt and extra
' spaces, resolve the first word with Cmd_Fill_Level1, and in configuration mode ('#' prompt)
' splice the words of the edit banner in after the command. Help helpers fill the shared
' cmd_status, or command_complete returns a completion word or a marker string. The console is
' then redrawn by selecting all its text and replacing it with the old text plus the new output,
' and cmd_status is cleared afterwards.
Partial Public Class frmswitchsim
	Inherits System.Windows.Forms.Form

	Private Sub procfor_keyascii63()

		Dim cmd As String
		Dim cmd_typed As String
		Dim sel_start As Integer
		Dim cmd_typed_length As Integer
		Dim cmd_typed1 As String
		Dim banner As String
		banner = ""
		Dim banner_split() As String
		Dim del_b As Boolean
		Dim del_t As Boolean
		
		If del_response = True Then
			' A yes/no delete confirmation is pending, so a fixed list of the two answers is shown
			' in place of any command lookup.
			cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "no       Don't delete everything under this level" & Chr(13) & Chr(10) & "yes      Delete everything under this level" & Chr(13) & Chr(10) & "Delete everything under this level? [yes, no] (no)"
			' Selecting the whole text and setting SelectedText rewrites the console with the help
			' appended and leaves the caret after the inserted text.
			txtconsole.SelectionStart = 0 : txtconsole.SelectionLength = Len(txtconsole.Text)
			If cmd_banner = "" Then
				txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status
			Else
				txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status
			End If
		Else
			' The element before the last is the text of the last console line.
			Dim v() As String = Split(txtconsole.Text & vbLf, vbLf, -1)
			' Adding vbLf before splitting leaves an empty last element, so index UBound-1 is the
			' last real line; for "a" & CrLf & "b c" the pieces are "a" & Cr, "b c" and "", giving
			' "b c".
			cmd = v(UBound(v, 1) - 1)
			
			If InStr(cmd, cli_prompt) <> 0 Then
				Dim n1 As Integer = InStr(cmd, cli_prompt)
				' Cuts off any text before the prompt so that only the prompt plus the typed words
				' stay, and the next line can drop exactly Len(cli_prompt) characters.
				cmd = Mid(cmd, n1)
				cmd_typed = Microsoft.VisualBasic.Right(cmd, Len(cmd) - Len(cli_prompt))
			Else
				cmd_typed = ""
			End If
			
			' Position of the last space in the raw text. It equals the raw length when the line
			' ends with a space ("set " gives 4 and 4); "set sy" gives 4 and 6, meaning a word is
			' still being typed.
			sel_start = InStrRev(cmd_typed, " ")
			cmd_typed_length = Len(cmd_typed)
			cmd_typed = Trim_spaces(cmd_typed)
			cmd_typed = LTrim(cmd_typed)
			cmd = cmd_typed
			cmd_typed_split = Split(cmd_typed, " ", -1)
			cmd_typed1 = ""
			If UBound(cmd_typed_split, 1) >= 0 Then
				cmd_typed1 = cmd_typed_split(0)
			End If
			
			' And binds tighter than Or, so this branch runs when the first word resolves to a
			' command, or when the line has only one word, whatever the lookup returned.
			If CStr(Cmd_Fill_Level1(cmd_typed1)) <> "Command Not Found" And CStr(Cmd_Fill_Level1(cmd_typed1)) <> "Ambigiuos Command" Or UBound(cmd_typed_split, 1) = 0 Then
				cmd_typed_split(0) = Cmd_Fill_Level1(cmd_typed1)
				If UBound(cmd_typed_split, 1) >= 0 And cmd_banner <> "[edit]" And cmd_typed <> "" Then
					If prompt = "#" Then
						Dim banner1 As String
						' Drops the first and last characters of cmd_banner and then its first
						' word, so a banner "[edit a b]" leaves banner = "a b".
						banner1 = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
						banner_split = Split(Microsoft.VisualBasic.Right(banner1, Len(banner1) - 1), " ", -1)
						Dim y As Integer
						If UBound(banner_split, 1) > 0 Then
							banner = banner_split(1)
							For y = 2 To UBound(banner_split, 1)
								banner = banner & " " & banner_split(y)
							Next
						End If
						If UBound(cmd_typed_split, 1) >= 0 Then
							If banner <> "" Then
								cmd_typed = banner
								For y = 1 To UBound(cmd_typed_split, 1)
									cmd_typed = cmd_typed & " " & cmd_typed_split(y)
								Next
							Else
								cmd_typed = cmd_typed_split(1)
								For y = 2 To UBound(cmd_typed_split, 1)
									cmd_typed = cmd_typed & " " & cmd_typed_split(y)
								Next
							End If
						End If
						cmd_typed = cmd_typed_split(0) & " " & cmd_typed
						Dim last_arg As String
						last_arg = cmd_typed_split(UBound(cmd_typed_split, 1))
					End If
				End If

				If InStr(cmd_typed & " ", " to ") <> 0 Then
					If Split(cmd_typed, " ", -1)(1) <> "security" Then
						'security zones and deletee everything arguments otherwise. Prevent deleteing everything of zones instead of security zones easily if error.
						Dim to_split() As String = Split(cmd_typed & " ", " to ", -1)
						Dim tmp_cmd_split() As String = Split(Trim(to_split(0)), " ", -1)
						Dim temp_arg As String = to_split(1)
						temp_arg = Trim(temp_arg)
						Dim temp_arg_split() As String = Split(temp_arg, " ", -1)
						If temp_arg <> "" Then
							' Puts back all words before "to" except the last two, so the example
							' becomes "rename a d".
							For idx As Integer = UBound(tmp_cmd_split, 1) - 2 To 0 Step -1
								temp_arg = tmp_cmd_split(idx) & " " & temp_arg
							Next
							cmd_typed = temp_arg
						Else
							' Nothing follows "to" yet: the flag is set and the line is cut to the
							' words before "to" minus the last two, for example "rename a".
							del_b = True
							temp_arg = tmp_cmd_split(0)
							For idx As Integer = 1 To UBound(tmp_cmd_split, 1) - 2
								temp_arg = temp_arg & " " & tmp_cmd_split(idx)
							Next
							cmd_typed = temp_arg
						End If
					End If
				End If
									
				If cmd_typed = "" Then
					Call Help_CmdLinePrompt()
				ElseIf sel_start = cmd_typed_length Then
					'command name is being typed on command line.
					If CStr(cmd_typed_split(0)) = "edit" Or CStr(cmd_typed_split(0)) = "set" Or CStr(cmd_typed_split(0)) = "top" Or CStr(cmd_typed_split(0)) = "rename" Or CStr(cmd_typed_split(0)) = "annotate" Or prompt <> "#" Then
						Call help_CmdComplete(cmd_typed, cmd)
					ElseIf CStr(cmd_typed_split(0)) = "run" And UBound(cmd_typed_split, 1) = 0 Then
						'operational mode. Run Just by itself should show all the commands in operational mode.
						mode = "om"
						Call Help_CmdLinePrompt()
						mode = "cm"
					ElseIf CStr(cmd_typed_split(0)) = "run" Then
						'operational mode. Command specified after run.
						mode = "om"
						' Removes the first word ("run") from the line, leaving the
						' operational command to complete.
						cmd_typed = Mid(cmd_typed, InStr(cmd_typed & " ", " ") + 1)
						cmd_typed = LTrim(cmd_typed)
						Call help_CmdComplete(cmd_typed, cmd)
						mode = "cm"
					End If
					' cmd holds the trimmed text, and adding back the space keeps the space the
					' user had typed on the redrawn line.
					cmd_typed = cmd
					cmd = cmd & " "
				Else
					'command arguement is being typed on command line
					del_t = True
					If CStr(cmd_typed_split(0)) = "edit" Or CStr(cmd_typed_split(0)) = "set" Or CStr(cmd_typed_split(0)) = "top" Or CStr(cmd_typed_split(0)) = "rename" Or CStr(cmd_typed_split(0)) = "annotate" Or prompt <> "#" Or UBound(cmd_typed_split, 1) = 0 Then
						Call Help_CmdMiddle(cmd_typed, cmd)
					ElseIf CStr(cmd_typed_split(0)) = "run" And UBound(cmd_typed_split, 1) = 0 Then
						'operational mode. Run Just by itself should show all the commands in operational mode.
						mode = "om"
						Call Help_CmdLinePrompt()
						mode = "cm"
					ElseIf CStr(cmd_typed_split(0)) = "run" Then
						'operational mode. Command specified after run.
						mode = "om"
						cmd_typed = Mid(cmd_typed, InStr(cmd_typed & " ", " ") + 1)
						cmd_typed = LTrim(cmd_typed)
						Call help_CmdComplete(cmd_typed, cmd)
						mode = "cm"
					End If
				End If
				
				' Fallback when the helpers left cmd_status empty: it starts as "Commands Not
				' Available" and is then replaced according to the first word and the word count.
				If cmd_status = "" Then
					cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "Commands Not Available"
					If (CStr(cmd_typed_split(0)) = "exit" Or CStr(cmd_typed_split(0)) = "quit") And UBound(cmd_typed_split, 1) = 0 Then
						'exit quit configuration-mode completer.
						cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "configuration-mode"
					ElseIf CStr(cmd_typed_split(0)) = "load" And UBound(cmd_typed_split, 1) = 0 Then
						'override completor.
						cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "override"
					ElseIf UBound(cmd_typed_split, 1) >= 0 Then
						If CStr(cmd_typed_split(0)) = "commit" Or CStr(cmd_typed_split(0)) = "delete" Or CStr(cmd_typed_split(0)) = "rollback" Or CStr(cmd_typed_split(0)) = "show" Or CStr(cmd_typed_split(0)) = "up" Or (CStr(cmd_typed_split(0)) = "exit" Or CStr(cmd_typed_split(0)) = "quit") Then
							' A first word that is a prefix of "save" matches through InStr = 1,
							' so "sa" gives InStr("save", "sa") = 1.
							cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
						ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split, 1) = 0 Then
							'save completor
							cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
						ElseIf UBound(cmd_typed_split, 1) > 0 Then
							' A second word that is a prefix of "configuration-mode", or of
							' "override" with exactly three words, is complete, so only Enter is
							' offered.
							If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or (InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split, 1) = 2) Then
								'exit quit configuration-mode completer on entering arguements 
								cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
							ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split, 1) = 1 Then
								'override on entering arguements 
								cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
							ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split, 1) = 1 Then
								'save completor on entering arguements 
								cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
							End If
						End If
					End If
				End If
				
				
			ElseIf cmd_typed = "" Then
				Call Help_CmdLinePrompt()
			ElseIf cmd_status = "" Then
				If sel_start = cmd_typed_length Then
					cmd = cmd & " "
				End If
				cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "Commands Not Available"
				If (CStr(cmd_typed_split(0)) = "exit" Or CStr(cmd_typed_split(0)) = "quit") And UBound(cmd_typed_split, 1) = 0 Then
					'exit quit configuration-mode completer.
					cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "configuration-mode"
				ElseIf UBound(cmd_typed_split, 1) >= 0 Then
					If CStr(cmd_typed_split(0)) = "commit" Or CStr(cmd_typed_split(0)) = "delete" Or CStr(cmd_typed_split(0)) = "rollback" Or CStr(cmd_typed_split(0)) = "show" Or CStr(cmd_typed_split(0)) = "up" Or (CStr(cmd_typed_split(0)) = "exit" Or CStr(cmd_typed_split(0)) = "quit") Then
						cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
					ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split, 1) = 0 Then
						'save completor
						cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
					ElseIf UBound(cmd_typed_split, 1) > 0 Then
						'exit quit configuration-mode completer
						If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or (InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split, 1) = 2) Then
							cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
						ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split, 1) = 1 Then
							'override completor
							cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
						ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split, 1) = 1 Then
							'save completor
							cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
						End If
					End If
				End If
			End If
			
			' Both flags are reset here only, after the "to" completion has replaced whatever
			' status was built.
			If del_b = True And del_t = True Then
				cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "to"
				del_b = False
				del_t = False
			End If
			txtconsole.SelectionStart = 0 : txtconsole.SelectionLength = Len(txtconsole.Text)
			If cmd_banner = "" Then
				' The redrawn console gets the status, then the banner when there is one, then the
				' prompt and the typed line.
				txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status & Chr(13) & Chr(10) & cli_prompt & cmd
			Else
				txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status & Chr(13) & Chr(10) & cmd_banner & Chr(13) & Chr(10) & cli_prompt & cmd
			End If
		End If
		cmd_status = ""
		' not_bkspace is set before the synthetic BACKSPACE is queued, so it is already true when
		' that key arrives.
		not_bkspace = True
		SendKeys.Send("{BACKSPACE}")
	End Sub

	'controls the completion display on tab and spacebar presses (ambig or other)
	Private Sub procfor_keyascii9and32(ByVal intKey As Integer)
		Dim cmd As String
		Dim cmd_typed As String
		Dim cmd_typed1 As String
		Dim banner As String
		banner = ""
		Dim banner_split() As String
		Dim idx As Integer
		Dim tmp_cmd_typed As String
		Dim last_arg As String
		last_arg = ""
		
		Dim v() As String
		'converting the console text to get the last line from the command prompt.
		v = Split(txtconsole.Text & vbLf, vbLf, -1)
		cmd = v(UBound(v, 1) - 1)
		cmd = cmd.Trim
		If InStr(cmd, cli_prompt) <> 0 Then
			' The line was trimmed, so the prompt is assumed to start it and exactly
			' Len(cli_prompt) characters are dropped.
			cmd_typed = Microsoft.VisualBasic.Right(cmd, Len(cmd) - Len(cli_prompt))
		Else
			cmd_typed = ""
		End If
		cmd_typed = Trim(cmd_typed)
		cmd_typed = Trim_spaces(cmd_typed)
		' Keeps the text as typed, before the banner and "to" rewrites, for finding the last typed
		' word and for redrawing the line.
		tmp_cmd_typed = cmd_typed
		
		Dim v1() As String
		If cmd_typed <> "" Then
			v1 = Split(cmd_typed, " ", -1)
			Dim my_ret As String = ""
			v1 = Split(cmd_typed, " ")
			
			cmd_typed1 = ""
			If UBound(v1, 1) >= 0 Then
				cmd_typed1 = v1(0)
			End If
			' Unlike the '?' handler there is no one-word exception: the rewrite and completion
			' run only when the first word resolves.
			If Cmd_Fill_Level1(cmd_typed1) <> "Command Not Found" And CStr(Cmd_Fill_Level1(cmd_typed1)) <> "Ambigiuos Command" Then
				If UBound(v1, 1) >= 0 And cmd_banner <> "[edit]" AndAlso prompt = "#" Then
					Dim banner1 As String
					banner1 = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
					banner_split = Split(Microsoft.VisualBasic.Right(banner1, Len(banner1) - 1), " ", -1)
					If UBound(banner_split, 1) > 0 Then
						banner = banner_split(1)
						For idx = 2 To UBound(banner_split, 1)
							banner = banner & " " & banner_split(idx)
						Next
					End If
					If UBound(v1, 1) >= 0 Then
						If banner <> "" Then
							cmd_typed = banner
							For idx = 1 To UBound(v1, 1)
								cmd_typed = cmd_typed & " " & v1(idx)
							Next
						Else
							cmd_typed = v1(1)
							For idx = 2 To UBound(v1, 1)
								cmd_typed = cmd_typed & " " & v1(idx)
							Next
						End If
					End If
					cmd_typed = v1(0) & " " & cmd_typed
				End If
				If InStr(cmd_typed & " ", " to ") <> 0 Then
					If Split(cmd_typed, " ", -1)(1) <> "security" Then
						'security zones and deletee everything arguments otherwise. Prevent deleteing everything of zones instead of security zones easily if error.
						v1 = Split(cmd_typed & " ", " to ", -1)
						Dim tmp_cmd_split() As String = Split(Trim(v1(0)), " ", -1)
						Dim temp_arg As String = v1(1)
						temp_arg = Trim(temp_arg)
						Dim temp_arg_split() As String = Split(temp_arg, " ", -1)
						' The rewrite is done only when exactly one word follows "to"; otherwise
						' cmd_typed keeps the banner form.
						If UBound(temp_arg_split, 1) = 0 Then
							For idx = UBound(tmp_cmd_split, 1) - 2 To 0 Step -1
								temp_arg = tmp_cmd_split(idx) & " " & temp_arg
							Next
							cmd_typed = temp_arg
						End If
					End If
				End If
				' After the "to" branch v1 holds the pieces around " to ", so "x y to z" gives "z
				' " here. Otherwise it is the last typed word.
				last_arg = v1(UBound(v1, 1))
				
				If CStr(prompt) = "#" Then
					mode = "cm"
				Else
					mode = "om"
				End If
				
				Dim attn As Boolean
				attn = False
				Dim mloop_top As Integer
				For mloop_top = 0 To UBound(top_levelcmds, 1)
					' attn is set when the first word matches any entry of top_levelcmds, ignoring
					' case.
					If StrComp(v1(0), top_levelcmds(mloop_top), CompareMethod.Text) = 0 Then
						attn = True
						Exit For
					End If
				Next
				If my_ret = "" And (attn = True Or CStr(prompt) <> "#" Or UBound(v1, 1) = 0) Then
					my_ret = command_complete(cmd_typed, tmp_cmd_typed)
				ElseIf (v1(0) = "exit" Or v1(0) = "quit" Or v1(0) = "load") And UBound(v1, 1) = 1 Then
					If InStr("configuration-mode", v1(1)) = 1 Then
						my_ret = "configuration-mode"
					ElseIf InStr("override", v1(1)) = 1 Then
						my_ret = "override"
					Else
						my_ret = "Command Not Found"
					End If
				Else
					my_ret = "Command Not Found"
				End If
			ElseIf cmd_status = "" AndAlso my_ret = "" Then
				my_ret = Cmd_Fill_Level1(cmd_typed1)
			End If
			If intKey = 9 Then
				' Tab completes only when a real word came back that differs from the last word
				' already typed.
				If my_ret <> "Command Not Found" And CStr(my_ret) <> "Ambigiuos Command" And CStr(my_ret) <> "Identifier" And CStr(last_arg) <> CStr(my_ret) Then
					Dim tmp_cmd_split() As String = Split(tmp_cmd_typed, " ", -1)
					last_arg = tmp_cmd_split(UBound(tmp_cmd_split, 1))
					' Only the untyped rest is appended: last_arg "conf" and my_ret "configure"
					' leave 9 - 4 = 5 characters, "igure".
					my_ret = Microsoft.VisualBasic.Right(my_ret, Len(my_ret) - Len(last_arg))
					txtconsole.SelectionStart = 0
					txtconsole.SelectionLength = Len(txtconsole.Text)
					txtconsole.SelectedText = txtconsole.Text & my_ret
					not_bkspace = True
					SendKeys.Send("{BACKSPACE}")
					' The queued END moves the caret back to the end after the synthetic
					' BACKSPACE.
					SendKeys.Send("{END}")
				End If
			ElseIf intKey = 32 Then
				If my_ret <> "Command Not Found" And CStr(my_ret) <> "Ambigiuos Command" And CStr(my_ret) <> "Identifier" And CStr(last_arg) <> CStr(my_ret) And my_ret <> "" Then
					Dim tmp_cmd_split() As String = Split(tmp_cmd_typed, " ", -1)
					last_arg = tmp_cmd_split(UBound(tmp_cmd_split, 1))
					If Len(last_arg) <= Len(my_ret) Then
						'This condition effectively suppresses the erorr message when the undermentioned line is executed as the command status will be negative in length.
						my_ret = Microsoft.VisualBasic.Right(my_ret, Len(my_ret) - Len(last_arg))
					End If
					txtconsole.SelectionStart = 0
					Dim t As String = txtconsole.Text
					txtconsole.SelectionLength = Len(t)
					' Space appends the rest of the word plus a separating space. Unlike Tab, no
					' BACKSPACE or END is queued.
					txtconsole.SelectedText = txtconsole.Text & my_ret & " "
				End If
			End If
			If my_ret = "Ambigiuos Command" Then
				Dim in_buss As Integer
				For in_buss = 1 To 500
					Beep()
				Next
				cmd_status = ""
				' cmd_status is cleared first, so the list added by Help_CmdMiddle is the only
				' text shown after the "Ambigiuos Command" heading.
				Call Help_CmdMiddle(cmd_typed, tmp_cmd_typed)
				txtconsole.SelectionStart = 0 : txtconsole.SelectionLength = Len(txtconsole.Text)
				If cmd_banner = "" Then
					' The line is redrawn with tmp_cmd_typed, the text as the user typed it, not
					' the banner form.
					txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Ambigiuos Command" & cmd_status & Chr(13) & Chr(10) & cli_prompt & tmp_cmd_typed
				Else
					txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Ambigiuos Command" & cmd_status & Chr(13) & Chr(10) & cmd_banner & Chr(13) & Chr(10) & cli_prompt & tmp_cmd_typed
				End If
				not_bkspace = True
				SendKeys.Send("{BACKSPACE}")
				SendKeys.Send("{END}")
				' Cleared again so the listing does not carry over into the next key press.
				cmd_status = ""
			End If
		End If
	End Sub
End Class
