' Handles several configuration-mode commands of the switch simulator form. These cover deciding
' whether a neighbor's import policies let RIP routes in, rebuilding a rename command into a
' checked "set" statement, restoring the working configuration file and temp tables from their
' rollback copies, running an operational command, and saving the working configuration under a
' name. Shared form state ties them together: con is the OleDb connection, cmd_banner the current
' "[edit ...]" context, cmd_status the message shown to the user, and gstrpath the base folder.
' save_check copies the .jcf file first, then calls save_tables, which appends one section per
' table to a .tbl file of the same base name.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class frmswitchsim
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Returns True when the current device's import policy for the neighbor lets an all-RIP term
	''' through. Policies are walked in neigh_index order, their terms in match_index order, and the
	''' first term whose protocols are all "rip" decides the result by its first then-action.
	''' Example: term T1 matches ospf and is skipped; term T2 matches rip twice and its action is
	''' "reject", so the result is False.
	''' </summary>
	Public Function import_check(ByVal strNeighName As String) As Boolean
		
		'1 figure current device number
		
		Dim ic1 As New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
		' Appending "" turns a Nothing device name into an empty string before it becomes the LIKE
		' parameter.
		ic1.Parameters.AddWithValue("?", system_device & "")
		Dim ir1 As OleDb.OleDbDataReader
		Dim intcurrdevnumber As Integer
		Dim bln_fnd_routeracc As Boolean
		ir1 = ic1.ExecuteReader
		' Takes dev_num from the first device row that the LIKE pattern matches.
		ir1.Read()
		intcurrdevnumber = ir1.Item("dev_num")
		ir1.Close()
		
		
		' OleDb binds "?" placeholders by position, so AddWithValue calls must follow placeholder
		' order. The device number is concatenated into the text instead.
		Dim ic2 As New OleDb.OleDbCommand("SELECT import_policy from neighbors_pmt where neighbor_name = ? AND dev_num =  " & intcurrdevnumber & " order by neigh_index ", con)
		ic2.Parameters.AddWithValue("?", If(strNeighName, ""))
		Dim ir2 As OleDb.OleDbDataReader
		Dim ic3 As OleDb.OleDbCommand
		Dim ir3 As OleDb.OleDbDataReader
		Dim ic4 As OleDb.OleDbCommand
		Dim ir4 As OleDb.OleDbDataReader
		Dim ic5 As OleDb.OleDbCommand
		Dim ir5 As OleDb.OleDbDataReader
		
		import_check = False
		ir2 = ic2.ExecuteReader
		
		' A neighbor with no import policy rows counts as accepted.
		If Not ir2.HasRows Then
			'bgp is dissabled default is reject all
			import_check = True
			ir2.Close
			Exit Function
		End If
		
		Do While ir2.Read()
			
			'4 bring the froms for the policy
			ic3 = New OleDb.OleDbCommand("SELECT term_name from from_matchconditions_pmt where policy_name = ? AND dev_num = " & intcurrdevnumber & " order by match_index ", con)
			ic3.Parameters.AddWithValue("?", ir2.Item(0).ToString())
			ir3 = ic3.ExecuteReader
			
			' The first policy that has no terms at all ends the whole check with True, even when
			' later policies exist.
			If Not ir3.HasRows Then
				'default rule first statemnet in bgp group is community add is exported
				import_check = True
				ir3.Close
				ir2.Close()
				Exit Function
			End If
			
			Do While ir3.Read
				'5 for each from maching condition check the protocol
				ic4 = New OleDb.OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & intcurrdevnumber & " order by match_index ", con)
				' Policy name first, then term name, matching the two placeholders in order.
				ic4.Parameters.AddWithValue("?", ir2.Item(0).ToString())
				ic4.Parameters.AddWithValue("?", ir3.Item(0).ToString())
				ir4 = ic4.ExecuteReader()
				' Reset for each term. When the term has no protocol rows the loop below never
				' runs, so it counts like an all-rip term.
				bln_fnd_routeracc = True
				Do While ir4.Read()
					If ir4.Item(0) <> "rip" Then
						'not a rip so can not have network statement defined
						bln_fnd_routeracc = False
						Exit Do
					End If
				Loop
				ir4.Close()
				
				If bln_fnd_routeracc Then
					'all matching protocols are rip 6 look for the then accept or reject
					ic5 = New OleDb.OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & intcurrdevnumber & " order by actions_index ", con)
					ic5.Parameters.AddWithValue("?", ir2.Item(0).ToString())
					ic5.Parameters.AddWithValue("?", ir3.Item(0).ToString())
					'8 if then is accepted set to exported
					ir5 = ic5.ExecuteReader
					
					' Only the first action row is read. "accept" gives True, "reject" gives
					' False, and any other action leaves the result at False. A term with no
					' action rows gives True. Every branch ends the term loop.
					If ir5.HasRows Then
						ir5.Read()
						If ir5.Item(0).ToString() = "accept" Then
							import_check = True
							ir5.Close()
							Exit Do
						ElseIf ir5.Item(0).ToString() = "reject" Then
							'9 if then is rejetcd set to not exported
							import_check = False
						End If
						ir5.Close()
						Exit Do
					Else
						import_check = True
						ir5.Close()
						Exit Do
					End If
				End If
			Loop
			ir3.Close()
			' The flag still holds the last examined term's state. True means a term decided the
			' result, so the policy loop stops; otherwise the next policy is tried.
			If bln_fnd_routeracc Then
				Exit Do
			End If
		Loop
		' Reached when no term decided, or after a decision; with no deciding term the result
		' stays False.
		ir2.Close()
	End Function
	
	
	''' <summary>
	''' Turns "rename &lt;path&gt; to &lt;new&gt;" into a checked rename statement, then into a
	''' "set" statement that statementpath_check processes. Example: in context "[edit]", "rename
	''' interfaces ge-0/0/0 unit 0 to unit 1" becomes "set interfaces ge-0/0/0 unit 1".
	''' </summary>
	Private Sub rename_check(ByVal cmd_typed As String)
		'Syntax: rename [statement context] old-name to new-name
		'Example: 'rename router r1 to r2
		
		Dim arr_spc() As String
		Dim strfrom As String
		Dim strto As String
		Dim arr_spc_f() As String
		Dim arr_spc_t() As String
		Dim intcnt_f As Integer
		Dim intcnt_t As Integer
		Dim arr_spc_bnr() As String
		Dim cmd_prefix As String
		Dim strbnr As String
		strbnr = ""
		
		' Splitting on " to " gives an upper bound equal to the number of separators, so 0 means
		' none and more than 1 means several.
		arr_spc = Split(cmd_typed, " to ")
		If UBound(arr_spc) < 1 Then
			
			cmd_status = "syntax error, expecting to."
			
		ElseIf UBound(arr_spc) > 1 Then 
			
			cmd_status = "syntax error, can be rennamed only once."
			
		Else
			strfrom = arr_spc(0)
			strto = arr_spc(1)
			
			'check banner for last command submited
			cmd_prefix = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
			arr_spc_bnr = Split(Microsoft.VisualBasic.Right(cmd_prefix, Len(cmd_prefix) - 1), " ")
			If UBound(arr_spc_bnr) > 0 Then
				strbnr = arr_spc_bnr(1)
				For intcnt_f = 2 To UBound(arr_spc_bnr)
					strbnr = strbnr & " " & arr_spc_bnr(intcnt_f)
				Next 
			End If
			
			'check if part of the command is already in the banner
			'example >rename interface fa0 fa1 when in interface fa0 context
			arr_spc_f = Split(strfrom, " ")
			' The command word at index 0 is dropped. When a context is active, the banner path is
			' put in front so the statement is checked from the top level.
			If UBound(arr_spc_f) > 0 Then
				If strbnr <> "" Then
					strfrom = strbnr
					For intcnt_f = 1 To UBound(arr_spc_f)
						strfrom = strfrom & " " & arr_spc_f(intcnt_f)
					Next 
				Else
					strfrom = arr_spc_f(1)
					For intcnt_f = 2 To UBound(arr_spc_f)
						strfrom = strfrom & " " & arr_spc_f(intcnt_f)
					Next 
				End If
			End If
			strfrom = "rename " & strfrom 'reconstruct the rename command for processing
			
			'remove extra spaces if any
			strfrom = Trim(strfrom)
			' Besides trimming, this rebuilds arr_spc_f, which the matching loop below needs as
			' the word list of the full rename statement.
			arr_spc_f = Split(strfrom, " ")
			strfrom = arr_spc_f(0)
			For intcnt_f = 1 To UBound(arr_spc_f)
				strfrom = strfrom & " " & arr_spc_f(intcnt_f)
			Next 
			
			'check for syntax errors
			If statementpath_check(strfrom) = True Then
				strto = Trim(strto)
				arr_spc_t = Split(strto, " ")
				
				'combine strto and strfrom for delete processing
				For intcnt_f = 0 To UBound(arr_spc_f)
					If arr_spc_f(intcnt_f) = arr_spc_t(0) Then
						strto = arr_spc_f(1)
						For intcnt_t = 2 To (intcnt_f - 1)
							strto = strto & " " & arr_spc_f(intcnt_t)
						Next 
						For intcnt_t = 0 To UBound(arr_spc_t)
							strto = strto & " " & arr_spc_t(intcnt_t)
						Next 
						Exit For
					End If
				Next 
				'construct command for processing
				strto = "set " & strto
				
				statementpath_check(strto)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Restores the committed rollback state. The rollback .jcf file overwrites both working files,
	''' and the interface and static-route temp tables are refilled from their _roll copies. It is
	''' accepted only as a lone word at the top "[edit]" context, and only after a commit.
	''' </summary>
	Public Sub roolback_check(ByVal cmd_typed As String)
		Const j2config_roolback As String = "\jconfig_roolback.jcf"
		Const j2config_tmp As String = "\jconfig_tmp.jcf"
		Const j2config_tmp1 As String = "\jconfig_tmp1.jcf"
		Dim intfn As Integer
		Dim intfn_rl As Integer
		Dim intfn_tmp As Integer
		Dim strline As String
		Dim ic_del_tmp As OleDb.OleDbCommand
		Dim ic_sel_tmp As OleDb.OleDbCommand
		Dim ir_sel_tmp As OleDb.OleDbDataReader
		Dim ic_tmp As OleDb.OleDbCommand
		
		Dim p() As String
		p = Split(cmd_typed, " ")
		' An upper bound of 0 means nothing follows the command word.
		If cmd_banner = "[edit]" And UBound(p) <= 0 Then
			If blnCommited Then
				
				intfn = FreeFile()
				FileOpen(intfn, gstrpath & j2config_roolback, OpenMode.Input)
				intfn_rl = FreeFile()
				FileOpen(intfn_rl, gstrpath & j2config_tmp, OpenMode.Output)
				intfn_tmp = FreeFile()
				FileOpen(intfn_tmp, gstrpath & j2config_tmp1, OpenMode.Output)
				' The working configuration is flagged as changed before the files are
				' overwritten.
				config_modified = True
				Do While Not EOF(intfn)
					strline = LineInput(intfn)
					PrintLine(intfn_rl, strline)
					PrintLine(intfn_tmp, strline)
				Loop 
				FileClose(intfn)
				FileClose(intfn_rl)
				FileClose(intfn_tmp)
				
				
				' The temp table is emptied first, so the rollback rows replace it rather than
				' adding to it.
				ic_del_tmp = New OleDb.OleDbCommand("DELETE * from interface_details_temp", con)
				ic_del_tmp.ExecuteNonQuery()
				
				ic_sel_tmp = New OleDb.OleDbCommand("SELECT * From interface_details_roll", con)
				ir_sel_tmp = ic_sel_tmp.ExecuteReader
				Do While ir_sel_tmp.Read()
					' Parameters take roll-table columns 0–8 and then column 10. Column 9 is not
					' carried over, so the roll table's column positions must keep this layout.
					ic_tmp = New OleDb.OleDbCommand("INSERT INTO interface_details_temp (interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,dev_num) VALUES(?,?,?,?,?,?,?,?,?,?)", con)
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(0).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(1).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(2))
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(3).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(4).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(5).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(6).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(7).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(8).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(10))
					ic_tmp.ExecuteNonQuery()
				Loop 
				ir_sel_tmp.Close()
				
				
				' Same replace-all step for static routes.
				ic_del_tmp = New OleDb.OleDbCommand("DELETE * from static_routes_temp", con)
				ic_del_tmp.ExecuteNonQuery()
				
				ic_sel_tmp = New OleDb.OleDbCommand("SELECT * From static_routes_roll", con)
				ir_sel_tmp = ic_sel_tmp.ExecuteReader
				Do While ir_sel_tmp.Read()
					' Columns 0–6 of static_routes_roll map in order onto these seven fields, so
					' both tables must list the columns in this order.
					ic_tmp = New OleDb.OleDbCommand("INSERT INTO static_routes_temp(dest_ip,dest_mask,nexthop_ip,preference,metric,route_active,dev_num) VALUES (?,?,?,?,?,?,?)", con)
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(0).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(1).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(2).ToString())
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(3))
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(4))
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(5))
					ic_tmp.Parameters.AddWithValue("?", ir_sel_tmp.Item(6))
					ic_tmp.ExecuteNonQuery()
				Loop 
				ir_sel_tmp.Close()
				cmd_status = "rollback complete"
			Else
				cmd_status = "The configuration has not been yet comitted to rollback"
			End If
		Else
			cmd_status = "Command not found"
		End If
	End Sub
	
	Public Sub run_check(ByVal cmd_typed As String)
		Dim strarr() As String
		' Switches to mode "om" so the words after "run" are parsed as an operational command.
		' Mode is then set back to "cm" whatever it was before. Example: "run show interfaces"
		' checks "show interfaces". A bare "run" is passed on unchanged.
		mode = "om"
		strarr = Split(cmd_typed, " ")
		If UBound(strarr) > 0 Then
			cmd_typed = strarr(1)
			Dim j As Integer
			For j = 2 To UBound(strarr)
				cmd_typed = cmd_typed & " " & strarr(j)
			Next 
		End If
		statementpath_check(cmd_typed)
		mode = "cm"
	End Sub
	
	''' <summary>
	''' Saves the working configuration as &lt;gstrpath&gt;\config\&lt;name&gt;.jcf plus a matching
	''' .tbl table dump. It is accepted only at "[edit]" with exactly one argument after the command
	''' word.
	''' </summary>
	Public Sub save_check(ByVal cmd_typed As String)
		
		If cmd_banner <> "[edit]" Then
			cmd_status = "Command not found"
		Else
			
			Dim strarr() As String
			Dim strline As String
			
			strarr = Split(cmd_typed, " ")
			If UBound(strarr) <> 1 Then
				cmd_status = "Command not found"
			Else
				Dim if1 As Integer
				Dim if2 As Integer
				Dim findx As Integer
				Dim strfp As String
				Dim strfn As String
				Dim arrfn() As String
				Dim j As Integer
				Dim strfnp As String
				Dim strfullfilepath As String
				
				Dim filename As String
				filename = strarr(1)
				
				strfullfilepath = gstrpath & "\config\" & filename & ".jcf"
				Try
					
					'--- JCONFIG.JCF
					' copy the contents from  jconfig_tmp.jcf to filename.jcf
					if1 = FreeFile()
					FileOpen(if1, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
					if2 = FreeFile()
					FileOpen(if2, gstrpath & "\config\" & filename & ".jcf", OpenMode.Output)
					config_modified = True
					Do While Not EOF(if1)
						strline = LineInput(if1)
						PrintLine(if2, strline)
					Loop 
					FileClose(if1)
					FileClose(if2)
					
					'--- TABLES
					'findx gives the location of the last "\"
					findx = InStrRev(strfullfilepath, "\", -1)
					strfp = Microsoft.VisualBasic.Left(strfullfilepath, findx) 'strfp: string file path
					strfn = Microsoft.VisualBasic.Right(strfullfilepath, Len(strfullfilepath) - findx)
					arrfn = Split(strfn, ".")
					strfn = arrfn(0)
					For j = 1 To UBound(arrfn) - 1
						strfn = strfn & "." & arrfn(j)
					Next 
					strfn = strfn & "."
					
					strfnp = strfp & strfn & "tbl"
					save_tables(strfnp)
				Catch
					FileClose(if1, if2)
					cmd_status = "File Not Found"
				End Try
				
			End If
		End If
	End Sub
	
	''' <summary>
	''' Writes every table section in this fixed order into one file, which sets the section order a
	''' reader of the file sees. Each section is a "&lt;table&gt;" header followed by rows. The
	''' network description and diagram path are written last, each after its own tag line.
	''' </summary>
	Private Sub save_tables(ByVal strFileName As String)
		Dim if1 As Integer
		
		if1 = FreeFile()
		FileOpen(if1, strFileName, OpenMode.Output)
		
		save_devnames_tofile(if1)
		save_dev_modelinfotofile(if1)
		save_interface_details_pmt_tofile(if1)
		save_vlan_details_tofile(if1)
		save_vlan_interfacedetails_tofile(if1)
		save_stpdetails_tofile(if1)
		save_stpinterfacedetails_tofile(if1)
		save_vstpdetails_tofile(if1)
		save_vstpinterfacedetails_tofile(if1)
		save_poe_intdetails_tofile(if1)
		save_poe_details_tofile(if1)
		
		PrintLine(if1, "<description>")
		PrintLine(if1, net_des)
		
		PrintLine(if1, "<netpath>")
		PrintLine(if1, ndgmpath)
		
		FileClose(if1)
	End Sub
	
	''' <summary>
	''' The first reader is opened only to learn the column count and is then closed. The header
	''' line is therefore written even when the table has no rows. Each row is then written as one
	''' "column : value" line per field, ended by "[EOR]".
	''' </summary>
	Private Sub save_vlan_details_tofile(ByVal if1 As Integer)
		
		Dim ic_vlan_det As OleDb.OleDbCommand
		Dim ir_vlan_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_vlan_det = New OleDb.OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
		ir_vlan_det = ic_vlan_det.ExecuteReader
		ir_vlan_det.Read()
		PrintLine(if1, "<vlan_details_pmt>")
		intfieldcnt = ir_vlan_det.FieldCount
		ir_vlan_det.Close()
		
		intfieldcounter = 0
		ic_vlan_det = New OleDb.OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
		ir_vlan_det = ic_vlan_det.ExecuteReader
		Do While ir_vlan_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_vlan_det.GetName(intfieldcounter) & " : " & ir_vlan_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_vlan_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for vlan_interfacedet_pmt.
	''' </summary>
	Private Sub save_vlan_interfacedetails_tofile(ByVal if1 As Integer)
		
		Dim ic_vi_det As OleDb.OleDbCommand
		Dim ir_vi_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_vi_det = New OleDb.OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
		ir_vi_det = ic_vi_det.ExecuteReader
		ir_vi_det.Read()
		PrintLine(if1, "<vlan_interfacedet_pmt>")
		intfieldcnt = ir_vi_det.FieldCount
		ir_vi_det.Close()
		
		intfieldcounter = 0
		ic_vi_det = New OleDb.OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
		ir_vi_det = ic_vi_det.ExecuteReader
		Do While ir_vi_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_vi_det.GetName(intfieldcounter) & " : " & ir_vi_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_vi_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for stp_interfacedet_pmt.
	''' </summary>
	Private Sub save_stpinterfacedetails_tofile(ByVal if1 As Integer)
		
		Dim ic_rst_det As OleDb.OleDbCommand
		Dim ir_rst_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		ir_rst_det.Read()
		PrintLine(if1, "<stp_interfacedet_pmt>")
		intfieldcnt = ir_rst_det.FieldCount
		ir_rst_det.Close()
		
		intfieldcounter = 0
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		Do While ir_rst_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_rst_det.GetName(intfieldcounter) & " : " & ir_rst_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_rst_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for stp_details_pmt.
	''' </summary>
	Private Sub save_stpdetails_tofile(ByVal if1 As Integer)
		
		Dim ic_rst_det As OleDb.OleDbCommand
		Dim ir_rst_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM stp_details_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		ir_rst_det.Read()
		PrintLine(if1, "<stp_details_pmt>")
		intfieldcnt = ir_rst_det.FieldCount
		ir_rst_det.Close()
		
		intfieldcounter = 0
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM stp_details_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		Do While ir_rst_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_rst_det.GetName(intfieldcounter) & " : " & ir_rst_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_rst_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for vstp_details_pmt.
	''' </summary>
	Private Sub save_vstpdetails_tofile(ByVal if1 As Integer)
		
		Dim ic_rst_det As OleDb.OleDbCommand
		Dim ir_rst_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		ir_rst_det.Read()
		PrintLine(if1, "<vstp_details_pmt>")
		intfieldcnt = ir_rst_det.FieldCount
		ir_rst_det.Close()
		
		intfieldcounter = 0
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		Do While ir_rst_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_rst_det.GetName(intfieldcounter) & " : " & ir_rst_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_rst_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for vstp_interfacedet_pmt.
	''' </summary>
	Private Sub save_vstpinterfacedetails_tofile(ByVal if1 As Integer)
		
		Dim ic_rst_det As OleDb.OleDbCommand
		Dim ir_rst_det As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		ir_rst_det.Read()
		PrintLine(if1, "<vstp_interfacedet_pmt>")
		intfieldcnt = ir_rst_det.FieldCount
		ir_rst_det.Close()
		
		intfieldcounter = 0
		ic_rst_det = New OleDb.OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)
		ir_rst_det = ic_rst_det.ExecuteReader
		Do While ir_rst_det.Read()
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_rst_det.GetName(intfieldcounter) & " : " & ir_rst_det.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_rst_det.Close()
	End Sub
	
	''' <summary>
	''' Same two-pass section layout, for poe_intdetails_pmt.
	''' </summary>
	Private Sub save_poe_intdetails_tofile(ByVal if1 As Integer)
		
		Dim ic_bgppmt As OleDb.OleDbCommand
		Dim ir_bgppmt As OleDb.OleDbDataReader
		Dim intfieldcnt As Integer
		Dim intfieldcounter As Integer
		Dim strbuf As String
		
		ic_bgppmt = New OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)
		ir_bgppmt = ic_bgppmt.ExecuteReader
		ir_bgppmt.Read()
		PrintLine(if1, "<poe_intdetails_pmt>")
		intfieldcnt = ir_bgppmt.FieldCount
		ir_bgppmt.Close()
		
		intfieldcounter = 0
		ic_bgppmt = New OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)
		ir_bgppmt = ic_bgppmt.ExecuteReader
		Do While ir_bgppmt.Read()
			' Field names come from the reader, so the file follows the table's own column order
			' and needs no fixed column list.
			For intfieldcounter = 0 To intfieldcnt - 1
				strbuf = ir_bgppmt.GetName(intfieldcounter) & " : " & ir_bgppmt.Item(intfieldcounter)
				PrintLine(if1, strbuf)
			Next 
			PrintLine(if1, "[EOR]")
		Loop 
		ir_bgppmt.Close()
	End Sub
	
	
End Class
