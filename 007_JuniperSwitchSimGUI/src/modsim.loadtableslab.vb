Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.IO
Partial Module modsim
	
	'Following three declarations are used to manage netdgm file paths
	'The following indicates whether there is enough number of devices
	'to demonstrate topology
	
	'Following declaration is used to keep track of the labs
	'This variable stores the console result that needs to be saved in resultfile
	'The following variable is used to keep track of the lab attempted count
	'Following declaration are used for NAT
	Public Sub load_tables1(ByVal strFileName As String)
		
		
		Dim rs As OleDbCommand
		Dim rd As OleDbDataReader
		Dim strnew As String
		Dim tblname As String = ""
		Dim tarr() As String
		Dim cntr As Integer
        Dim xtarr(0) As String

		Dim tbl_fieldnames As String = ""
		Dim temp_field As Integer


		Dim strtemp As String
		Dim sval As String = ""
		Dim svalues As New System.Collections.Generic.List(Of Object)
		Dim i As Integer
		
		i = FreeFile
		'open the file for input
		FileOpen(i, strFileName, OpenMode.Input)
		Try
		Do While Not EOF(i)
			strnew = LineInput(i)
            If strnew = "<description>" Then
                While Not EOF(i)
                    strnew = LineInput(i)
                    If strnew = "<netpath>" Then
                        strnew = LineInput(i)
                        ndgmpath = strnew
                        strjfilepath = functo_rettablefilepath(ndgmpath)
                        Exit While
                    ElseIf strnew = "<dev_coordinates>" Then
                        Exit While
                    Else
                        net_des = net_des & strnew
                    End If
                End While
                Exit Do
            End If
			If InStr(strnew, "<") = 0 Then
                If (StrComp(strnew, "[EOR]") = 0) Then
                    sval = VB.Left(sval, Len(sval) - 1)
                    rs = New OleDbCommand("insert into " & tblname & "(" & tbl_fieldnames & ") values(" & sval & ")", Connection)
                    For Each pval As Object In svalues
                        rs.Parameters.AddWithValue("?", pval)
                    Next
                    rs.ExecuteNonQuery()
                    sval = ""
                    svalues.Clear()
                    temp_field = 0
                Else

                    tarr = Split(strnew, ":")
                    tarr(0) = Trim(tarr(0))
                    tarr(1) = Trim(tarr(1))
                    If (tarr(0) = "ip_fulladd") And (tarr(1) <> "UA") Then
                        tarr(1) = Trim(tarr(1)) & ":" & Trim(tarr(2)) & ":" & Trim(tarr(3)) & ":" & Trim(tarr(4)) & ":" & Trim(tarr(5)) & ":" & Trim(tarr(6)) & ":" & Trim(tarr(7)) & ":" & Trim(tarr(8))
                    ElseIf (tarr(0) = "link_localaddr") And (tarr(1) <> "UA") Then
                        tarr(1) = Trim(tarr(1)) & ":" & Trim(tarr(2)) & ":" & Trim(tarr(3)) & ":" & Trim(tarr(4)) & ":" & Trim(tarr(5)) & ":" & Trim(tarr(6)) & ":" & Trim(tarr(7)) & ":" & Trim(tarr(8))
                    ElseIf (tarr(0) = "ip_entadd") And (tarr(1) <> "UA") Then
                        If (UBound(tarr) > 4) Then
                            tarr(1) = Trim(tarr(1)) & ":" & Trim(tarr(2)) & ":" & Trim(tarr(3)) & ":" & Trim(tarr(4)) & ":" & Trim(tarr(5)) & ":" & Trim(tarr(6)) & ":" & Trim(tarr(7)) & ":" & Trim(tarr(8))
                        Else
                            tarr(1) = Trim(tarr(1)) & ":" & Trim(tarr(2)) & ":" & Trim(tarr(3)) & ":" & Trim(tarr(4))
                        End If
                    Else
                        tarr(1) = Trim(Mid(strnew, InStr(strnew, ":") + 1))
                    End If
                    svalues.Add(configvalue(tarr(1), xtarr(temp_field)))
                    sval = sval & "?,"
                    temp_field = temp_field + 1
				End If
			Else
				tblname = VB.Left(strnew, Len(strnew) - 1)
                tblname = VB.Right(tblname, Len(tblname) - 1)
				tblname = functo_rettablename(tblname)
				rs = New OleDbCommand("select * from " & tblname, Connection)
				rd = rs.ExecuteReader
				
				rd.Read()
				tbl_fieldnames = ""
				ReDim xtarr(rd.FieldCount - 1)
				For cntr = 0 To rd.FieldCount - 1
                    tbl_fieldnames = tbl_fieldnames & rd.GetName(cntr) & ","
					xtarr(cntr) = rd.GetFieldType(cntr).ToString
				Next 
                tbl_fieldnames = VB.Left(tbl_fieldnames, Len(tbl_fieldnames) - 1)
				temp_field = 0
        rs = New OleDbCommand("delete *  from " & tblname, Connection)
				rs.ExecuteNonQuery()
				rd.Close()
			End If

		Loop 
		Finally
			If rd IsNot Nothing Then rd.Close()
			FileClose(i)
		End Try

        rs = New OleDbCommand("delete * from interface_details_temp ", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into interface_details_temp select * from interface_details_pmt", Connection)
        rs.ExecuteNonQuery()


        rs = New OleDbCommand("delete * from vlan_details_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into vlan_details_temp select * from vlan_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vlan_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into vlan_interfacedet_temp select * from vlan_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from poe_intdetails_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into poe_intdetails_temp select * from poe_intdetails_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from poe_details_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into poe_details_temp select * from poe_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from interface_holdtime_temp ", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into interface_holdtime_temp select * from interface_holdtime_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from stp_details_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into stp_details_temp select * from stp_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from stp_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into stp_interfacedet_temp select * from stp_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_details_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into vstp_details_temp select * from vstp_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into vstp_interfacedet_temp select * from vstp_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from Device", Connection)
        rs.ExecuteNonQuery()
        fetchdevmodel_det()
	End Sub
    Private Sub procto_store_usertypedcommand(ByVal strconsoleres As String)

        If Not strconsoleres = "" Then
            strconsoleres = Trim(strconsoleres)
            strconsoleres = "user@" & system_device & prompt & strconsoleres
            strconsoleres1 = strconsoleres1 & Chr(13) & Chr(10) & strconsoleres
        End If
    End Sub
	Private Sub checkdevcoordinates()

		Dim rs As OleDbCommand
		Dim rd As OleDbDataReader
		'Check whether netdgm file for the experiment is selected or not
		rs = New OleDbCommand("select * from hostnames", Connection)
		rd = rs.ExecuteReader

        If Not rd.HasRows Then
            gblnopenexp = False
        Else
            gblnopenexp = True
        End If
	End Sub
    Private Sub load_nattables()

        Dim rs As OleDbCommand
        rs = New OleDbCommand("delete * from sourcenatpool_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into sourcenatpool_temp select * from sourcenatpool_pmt", Connection)
        rs.ExecuteNonQuery()


        rs = New OleDbCommand("delete * from sourcenat_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into sourcenat_temp select * from sourcenat_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from destnatpool_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into destnatpool_temp select * from destnatpool_pmt", Connection)
        rs.ExecuteNonQuery()


        rs = New OleDbCommand("delete * from destnat_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into destnat_temp select * from destnat_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from staticnat_temp", Connection)
        rs.ExecuteNonQuery()
        rs = New OleDbCommand("insert into staticnat_temp select * from staticnat_pmt", Connection)
        rs.ExecuteNonQuery()
    End Sub
	
	
    Private Function functo_rettablefilepath(ByVal netdgmpath As String) As String


        Dim xoffset As Integer
        Dim tablefpath As String


        xoffset = InStrRev(netdgmpath, ".")

        tablefpath = Mid(netdgmpath, 1, xoffset - 1)
        tablefpath = tablefpath & ".tbl"
        functo_rettablefilepath = tablefpath
    End Function
	Private Function configvalue(ByVal fldval As String, ByVal fldtype As String) As Object
		Select Case fldtype
			Case "System.Int32"
				Return Val(fldval)
			Case "System.Boolean"
				Return CBool(fldval)
			Case "System.Decimal"
				Return CDec(fldval)
			Case Else
				Return fldval
		End Select
	End Function
	Private Function functo_rettablename(ByVal strtblname As String) As String
		Dim schema As System.Data.DataTable
		schema = Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
		For Each row As System.Data.DataRow In schema.Rows
			If String.Equals(CStr(row("TABLE_NAME")), strtblname, StringComparison.OrdinalIgnoreCase) Then
				Return "[" & CStr(row("TABLE_NAME")) & "]"
			End If
		Next
		Throw New ArgumentException("Unknown table: " & strtblname)
	End Function
	Function configstr(ByVal fldval As String, ByVal fldtype As String) As String
		Select Case fldtype
			Case "System.String"
				configstr = "'" & fldval & "'"
			Case "System.Int32"
				configstr = Val(fldval)
			Case "System.Boolean"
				configstr = CBool(fldval)
			Case "System.Decimal"
				configstr = CDec(fldval)
		End Select

	End Function
	
	
	
    Public Sub procto_commit()

        prompt = "#"
        Dim cmd As String
        cmd = "commit"
        condfor_commandtyped(cmd)

    End Sub
    Public Sub add_interfaceinfo_dhcptable()

        Dim rs As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1 As OleDbDataReader
        rs = New OleDbCommand("delete * from DHCP_Details_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("SELECT * from dev_names", Connection)
        rd = rs.ExecuteReader
        Do While rd.Read
            Dim ref As Integer = rd(0)
            Dim intname As String
            Dim next_hop_dev As String
            Dim next_hop_intname As String
            rs = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_temp where dev_num=" & ref, Connection)
            rd1 = rs.ExecuteReader
            Do While rd1.Read
                intname = rd1(0)
                next_hop_dev = rd1(1)
                next_hop_intname = rd1(2)
                rs = New OleDbCommand("insert into DHCP_Details_temp(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & ref & ")", Connection)
                rs.Parameters.AddWithValue("?", intname)
                rs.Parameters.AddWithValue("?", next_hop_dev)
                rs.Parameters.AddWithValue("?", next_hop_intname)
                rs.ExecuteNonQuery()
            Loop
            rd1.Close()

        Loop
        rd.Close()

    End Sub

	Public Sub procto_loadlab(ByVal lab_path As String, ByVal strtmplabname As String)
		
		Dim strlabpath As String
		
		If lab_path = "" Then
			MsgBox("Demo version doesn't support this lab", MsgBoxStyle.Information)
			Exit Sub
		End If


        save_labcompleted()
        If Not gintlabind = 0 Then
            gintprevlabind = gintlabind
        End If
        strconsoleres1 = ""
		gintlabcomplete = 0 'Reset the lab complete variable flag as there into scoring and 0=success and 1=failure
		gblnlabsuccess = False
		intlabattemptedcnt = 0
		'Reset the netdesc file variable
        net_des = ""
		
		lab_name = strtmplabname
		
		'gstrpath contains the installation path
		lab_path = gstrpath & lab_path
		
		gintlabind = functoret_labind_forlabname
		Dim strqueried_configfilename As String
		'Check whether lab is attempted/exercised
		'if yes then resume from where it is left
		strqueried_configfilename = functocheck_labattempted
		If strqueried_configfilename <> "" Then
			'Calling procedure to read the last attempted configuration file
			lastattempted_configfile(strqueried_configfilename)
		Else
			'read from the file and delete
			'from dynamic transaction tables
			'Read the netdgm file name from the file
            readfrom_exportedfile(lab_path)
			
			fetch_netdgmpath_fromfile(lab_path)
			'Fetch the entries from the table from the file

            strlabpath = fetch_tableentriesfrom_file(lab_path)

            'Read the entries from file and load onto the transaction tables
            load_tables1(strlabpath)

            'Fetch the devices from the transaction table and place them in arr

            fetch_devicenames()

            'Fetch the device index of the experiment
            fetch_deviceused_index()

            'Delete the entries from the dynamic transaction tables
            delete_tableentry()
            'Inserting the device names by making reference from the topology
            insert_deviceinfo_tostptable()
			
			'Set the prompt
			user_host = "user@" & user_device
            prompt = ">"
            'Set the cli_prompt which will be displayed on promt field
            cli_prompt = user_host & prompt
			
			'Set the mode to operational
            mode = "om"
			'Reset the labpath to null
			lab_path = ""
			
		End If
	End Sub
	Private Sub lastattempted_configfile(ByVal strconfigfilename As String)
		
		Dim filenum As Integer
        Dim result As String
		Dim jfilenum, joutfilenum As Integer
		Dim tmpfilenum As Integer
		'Remove the configuration path and rebuild it
		
		strconfigfilename = gstrpath & "\user_conf\" & strconfigfilename
		If strconfigfilename <> "" Then
			filenum = FreeFile
			FileOpen(filenum, strconfigfilename, OpenMode.Input)
			'open the file for input
			jfilenum = FreeFile
			FileOpen(jfilenum, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
			'open the file for output
			joutfilenum = FreeFile
			FileOpen(joutfilenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
            'open the temp file for output
            tmpfilenum = FreeFile
            FileOpen(tmpfilenum, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
            'open the temp1 file for output
			
			Do While Not EOF(filenum)
				
				result = LineInput(filenum)
				PrintLine(jfilenum, result)
				PrintLine(joutfilenum, result)
				PrintLine(tmpfilenum, result)
			Loop 
			FileClose(filenum)
			FileClose(jfilenum)
			FileClose(joutfilenum)
            FileClose(tmpfilenum)
			
			'Set net_des as empty as this is checked in the main form
			'to update message on the queue
            net_des = ""
			
			
			Dim Xoffset As Integer
			Dim tablefpath As String
			Dim strfilename As String

            ' Open the jcf file with the path
			Dim tmpstrarr() As String
			'Retrieve the file path and file name from the file path

			Xoffset = InStrRev(strconfigfilename, "\")
			tablefpath = VB.Left(strconfigfilename, Xoffset)
			strfilename = VB.Right(strconfigfilename, Len(strconfigfilename) - Xoffset)
			'Keep tracking of the file name
			'Two tables get created if one + tbl and other
			'name + exp + tbl
            tmpstrarr = Split(strfilename, ".")
            strfilename = tmpstrarr(0)
            Dim tmp As Integer
            For tmp = 1 To UBound(tmpstrarr) - 1
                strfilename = strfilename & "." & tmpstrarr(tmp)
            Next
            strfilename = strfilename & "."


			strfilename = tablefpath & strfilename & "tbl"
   			
   			load_tables1(strfilename) 'conf tbl file path was passed
			fetch_devicenames()
			system_device = user_System_devices_map(0, 0)
			user_device = user_System_devices_map(0, 1)
			fetch_deviceused_index()
			system_device = user_System_devices_map(0, 0)
			user_device = user_System_devices_map(0, 1)
			user_host = "user@" & user_device
			prompt = ">"
			cli_prompt = user_host & prompt
		End If
	End Sub
    Private Function functocheck_labattempted() As String


        Dim rs As OleDbCommand
        Dim rd As OleDbDataReader
        Dim blnlabattempt As Boolean
        Dim strfinalcfi As String = ""

        rs = New OleDbCommand("select * from Lab_DemoGUIExercises where labind=" & gintlabind, Connection)
        rd = rs.ExecuteReader
        functocheck_labattempted = ""
        If rd.HasRows = True Then
            rd.Read()
            blnlabattempt = rd(4)
            strfinalcfi = IIf(IsDBNull(rd(7)), "", rd(7))
            lab_name = rd(1)
        End If

        rd.Close()

        If blnlabattempt = True Then
            If strfinalcfi <> "" And strfinalcfi <> "NA" Then
                functocheck_labattempted = strfinalcfi
                'check for the configuration file exist
                'if not then lab has to restart from begin
                If Not check_configurationfile_exists(strfinalcfi) Then
                    functocheck_labattempted = ""
                End If
            Else
                functocheck_labattempted = ""

            End If

        Else
            functocheck_labattempted = ""

        End If

    End Function
    Private Function check_configurationfile_exists(ByVal strconfigfname As String) As Boolean

        Dim strfilename As String

        strfilename = gstrpath & "\user_conf\" & strconfigfname
        If System.IO.File.Exists(strfilename) Then
            check_configurationfile_exists = True
        Else
            check_configurationfile_exists = False
        End If

    End Function
    Private Function functoret_labind_forlabname() As Integer

        Dim rd As OleDbDataReader
        Dim rs As OleDbCommand

        rs = New OleDbCommand("select labind from Lab_DemoGUIExercises where labname=?", Connection)
        rs.Parameters.AddWithValue("?", If(lab_name, ""))
        rd = rs.ExecuteReader

        If rd.HasRows Then
            rd.Read()
            functoret_labind_forlabname = rd(0)
        End If
        rd.Close()

    End Function
    Public Sub save_labcompleted()
        Dim rs As OleDbCommand
        Dim rd As OleDbDataReader
        Dim labsuccess As Boolean
        Dim total_count As Integer
        Dim expected_answer_count As Integer
        Dim blnlabreset As Boolean

        labsuccess = False

        If Not gintlabind = 0 And strjfilepath <> "" Then

            'First check whether the last attempted flag is set earlier
            rs = New OleDbCommand("select * from Lab_DemoGUIExercises where labind=" & gintlabind, Connection)
            rd = rs.ExecuteReader
            If rd.HasRows = True Then
                rd.Read()
                blnlabreset = rd(6)
            End If
            rd.Close()

            'If the lab_reset flag is set then don't update the value
            If Not blnlabreset Then

                'Get the total_answer_count
                rs = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind, Connection)
                rd = rs.ExecuteReader
                If rd.HasRows Then
                    rd.Read()
                    total_count = rd(0)
                End If
                rd.Close()
                'Get the expected_answer count
                rs = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind & " and labsuccess=" & "yes", Connection)
                rd = rs.ExecuteReader
                If rd.HasRows Then
                    rd.Read()
                    expected_answer_count = rd(0)
                End If
                rd.Close()

                If expected_answer_count <> 0 Then
                    If total_count = expected_answer_count Then
                        labsuccess = True
                    End If
                End If
                'Check if total count match with labsuccess_count
                'If yes then set the end file_contents
                If labsuccess = True Then
                    rs = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=yes,lab_completed=yes where labind=" & gintlabind, Connection)
                    rs.ExecuteNonQuery()
                Else
                    rs = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=yes,lab_completed=No where labind=" & gintlabind, Connection)
                    rs.ExecuteNonQuery()

                End If
                'Save the labs file in the demoguiconfiguration files folder 
                save_labattempted_configurationfile()
            Else 'Since the lab_reset flag is set we don't store the contents in he last  _attempted folder
                rs = New OleDbCommand("update Lab_DemoGUIExercises set lab_reset=no where labind=?", Connection)
                rs.Parameters.AddWithValue("?", gintlabind)
                rs.ExecuteNonQuery()
            End If 'If of lab_reset

        End If 'If of intlabind <> 0 and strjfilepath <> ""

    End Sub
    Private Sub save_labattempted_configurationfile()
        Dim tmplabcfile As String
        Dim pos As Integer
        Dim strarr() As String
        Dim result As String
        Dim jfilenum As Integer
 

        tmplabcfile = ""

        'Generate the configuration file name based on the labname
        If strjfilepath <> "" Then
            pos = InStrRev(strjfilepath, "\")
            tmplabcfile = Mid(strjfilepath, pos + 1)
            strarr = Split(tmplabcfile, ".")
            tmplabcfile = strarr(0)
            tmplabcfile = tmplabcfile & "_jguidemo_" & gintlabind & ".jcf"


            'This updates the configuration file name.
            'The configuration file name is created when the labs are
            'loaded the first time and always save's the config file internally

            Dim rs As OleDbCommand

            rs = New OleDbCommand("update Lab_DemoGUIExercises set lab_conf_filename=? where labind=" & gintlabind, Connection)
            rs.Parameters.AddWithValue("?", tmplabcfile)
            rs.ExecuteNonQuery()

            tmplabcfile = App_path() & "\user_conf\" & tmplabcfile


            Dim filenum As Integer 'File number

            'Write_configuration file to labconfiguration file
            filenum = FreeFile()

            'Open the file for input
            FileOpen(filenum, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)

            'open the file for output
            'to run experiment as a seperate copy
            'Saving the record in the user_conf. folder

            jfilenum = FreeFile()
            FileOpen(jfilenum, tmplabcfile, OpenMode.Output)


            Do While Not EOF(filenum)
                result = LineInput(filenum)
                PrintLine(jfilenum, result)
            Loop
            FileClose(filenum)
            FileClose(jfilenum)

            'Saving the table information
            Dim Xoffset As Integer
            Dim tablefpath As String
            Dim strfilename As String

            'Open the jcf file with the path and store the table information in file name.tbl format
            Dim tmpstrarr() As String
            'Retrieve the file path and file file sname from the file path

            Xoffset = InStrRev(tmplabcfile, "\")
            tablefpath = VB.Left(tmplabcfile, Xoffset)
            strfilename = VB.Right(tmplabcfile, Len(tmplabcfile) - Xoffset)
            'Keep tracking of the file name
            'Two tables get created if one + tbl and other
            'name + exp + tbl

            tmpstrarr = Split(strfilename, ".")
            strfilename = tmpstrarr(0)
            Dim tmp As Integer
            For tmp = 1 To UBound(tmpstrarr) - 1
                strfilename = strfilename & "." & tmpstrarr(tmp)
            Next
            strfilename = strfilename & "."


            strfilename = tablefpath & strfilename & "tbl"
            save_tables(strfilename)
        End If
    End Sub
    Private Sub procto_delete_interface_holdtimetable()

        Dim rs As OleDbCommand
        rs = New OleDbCommand("delete * from interface_holdtime_pmt", Connection)
        rs.ExecuteNonQuery()

    End Sub
    Public Sub insert_deviceinfo_tostptable()
        Dim rs As OleDbCommand
        Dim rd As OleDbDataReader

      
        rs = New OleDbCommand("select * from dev_names", Connection)
        rd = rs.ExecuteReader
        Do While rd.Read()
            rs = New OleDbCommand("insert into stp_details_temp(dev_num,dev_name)values(" & rd(0) & ",?)", Connection)
            rs.Parameters.AddWithValue("?", rd(1).ToString())
            rs.ExecuteNonQuery()
        Loop
        rd.Close()

    End Sub
    Public Sub delete_tableentry()

        Dim rs As OleDbCommand

        rs = New OleDbCommand("delete * from stp_details_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from stp_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from stp_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from stp_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_details_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vstp_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vlan_details_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vlan_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vlan_interfacedet_temp", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from vlan_interfacedet_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from poe_details_pmt", Connection)
        rs.ExecuteNonQuery()

        rs = New OleDbCommand("delete * from poe_details_temp", Connection)
        rs.ExecuteNonQuery()


        guard_band = 0
        poemanage = ""

    End Sub
	Public Sub fetch_deviceused_index()
		
		Dim rs As OleDbCommand
		Dim rd As OleDbDataReader
		'Find the index of the device used for experiment
		
        rs = New OleDbCommand("select * from Device where Device_Name = ?", Connection)
        rs.Parameters.AddWithValue("?", If(user_device, ""))
		rd = rs.ExecuteReader
		If rd.HasRows() Then
            rd.Read()

            dev_used_ind = rd(0)
            device_cat = rd(1)
        End If
		rd.Close()
	End Sub


	
End Module
