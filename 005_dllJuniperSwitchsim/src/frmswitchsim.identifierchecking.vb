' Loads saved configurations and checks the values typed after command identifiers in the
' simulator's command line. load_check copies a named configuration file into two working files
' while the prompt is in edit mode. load_tables replays a sectioned text file into database tables
' over the shared connection con, and mirrors most of those tables into matching temp tables. Each
' *_checking function takes an identifier and its typed value and returns True only when the value
' meets its rule. Several of them also write an error message into the shared cmd_status, or read
' shared state such as commands, device_cat and system_device, and they hand numeric and existence
' checks to helpers such as number_check and checkforvlanexists.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Security.Permissions
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the load override command. It runs only when cmd_banner is "[edit]"; otherwise it
    ''' sets cmd_status to "Command not found" without touching any file.
    ''' </summary>
    Sub load_check(ByVal cmd_typed As String)
        Dim filename, command() As String
        Dim intCtr As Integer
        Dim StrLine As String
        Dim intcount As Integer
        Dim k As Integer
        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' Splitting on single spaces means exactly three words are required: "load override base"
        ' gives UBound 2, while a trailing space adds an extra element and the command is
        ' rejected.
        command = Split(cmd_typed, " ")
        If UBound(command) <> 2 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' The arguments are the reverse of a usual substring search: the typed word must occur
        ' inside "override", so abbreviations such as "over" or "ride" are accepted. An empty
        ' word, which a doubled space produces, also passes because InStr returns 1 for an empty
        ' search string.
        If InStr("override", command(1)) = 0 Then
            cmd_status = "Command not found"
            Exit Sub
        End If

        ' The third word is the file name without its extension and is looked up as
        ' gstrpath\config\<name>.jcf, so "base" opens base.jcf.
        filename = command(2)
        Try
            intCtr = FreeFile()
            FileOpen(intCtr, (gstrpath & "\config\" & filename & ".jcf"), OpenMode.Input)
            intcount = FreeFile()
            ' Both working copies are opened in Output mode, which truncates them, so the chosen
            ' file replaces whatever jconfig_tmp.jcf and jconfig_tmp1.jcf held before, line for
            ' line.
            FileOpen(intcount, (gstrpath & "\jconfig_tmp.jcf"), OpenMode.Output)
            k = FreeFile()
            FileOpen(k, (gstrpath & "\jconfig_tmp1.jcf"), OpenMode.Output)
            ' config_modified is raised before copying starts, so it is already True if the copy
            ' fails partway; config_load and the success message are set only after every line has
            ' been copied.
            config_modified = True
            While Not EOF(intCtr)
                StrLine = LineInput(intCtr)
                PrintLine(intcount, StrLine)
                PrintLine(k, StrLine)
            End While
            cmd_status = "load complete"
            config_load = True
            FileClose(intCtr)
            FileClose(intcount)
            FileClose(k)
        Catch exc As Exception
            ' Any exception while opening, reading or writing lands here, so errors other than a
            ' missing file also report "File not found".
            cmd_status = "File not found"
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds database tables from a text dump. A line containing "&lt;" starts a section, and
    ''' the section's table name is that line without its first and last characters. Inside a
    ''' section, "field: value" lines fill the current row and "[EOR]" ends a record. Rows are
    ''' tracked by a temporary numeric column NewCol, which is added at each header and dropped when
    ''' the section closes.
    ''' </summary>
    Sub load_tables(ByVal strFileName As String)
        Dim vstrline As String
        Dim table_name As String = ""
        Dim vbaseTable As String
        Dim splitline() As String
        Dim i As Integer
        Dim ofile As Integer
        Dim done As Boolean
        ' The file is opened before the Try, so a failed open raises straight to the caller; once
        ' the file is open, the Finally block closes it whether or not a query fails.
        ofile = FreeFile()
        FileOpen(ofile, strFileName, OpenMode.Input)
        Try
        i = 1
        ' done stays True only until the first header is read, which keeps the section close-out
        ' from running before any table has been named.
        done = True
        Do While Not EOF(ofile)
            vstrline = LineInput(ofile)
            If InStr(vstrline, "<") = 0 Then
                ' The next blank row is inserted at once with NewCol = i, so after the last record
                ' of a section one empty row is left over, and the close-out deletes it by that
                ' same number.
                If StrComp(vstrline, "[EOR]") = 0 Then
                    i = i + 1
                    Dim cmd As OleDbCommand = New OleDbCommand("INSERT INTO " & table_name & " (NewCol) VALUES (" & i & ")", con)
                    Dim icount As Integer
                    icount = cmd.ExecuteNonQuery()
                Else
                    ' Only the text before the first colon and the text between the first and
                    ' second colons are used, so a value containing a colon is cut short. A line
                    ' with no colon raises an index exception, which propagates after the Finally
                    ' closes the file.
                    splitline = Split(vstrline, ":")
                    splitline(0) = Trim(splitline(0))
                    splitline(1) = Trim(splitline(1))
                    ' Literal True and False are written unquoted into the SQL so the column
                    ' receives a boolean; every other value is passed as an OleDb parameter.
                    If splitline(1) = "True" Or splitline(1) = "False" Then
                        Dim cmd As OleDbCommand = New OleDbCommand("UPDATE " & table_name & " SET " & (splitline(0)) & "   = " & (splitline(1)) & " where NewCol = " & i, con)
                        Dim icount As Integer
                        icount = cmd.ExecuteNonQuery()
                    Else
                        Dim cmd As OleDbCommand = New OleDbCommand("UPDATE " & table_name & " SET " & (splitline(0)) & "   = ? where NewCol = " & i, con)
                        cmd.Parameters.AddWithValue("@value", splitline(1))
                        Dim icount As Integer
                        icount = cmd.ExecuteNonQuery()
                    End If

                End If
            Else
                ' A new header closes the previous section: the row numbered i is deleted and
                ' NewCol is dropped. This assumes every record, the last included, ends with
                ' [EOR]; otherwise the deleted row holds that last record's fields.
                If done = False Then
                    Dim cmd As OleDbCommand = New OleDbCommand("DELETE * from " & table_name & " where NewCol = " & i, con)
                    Dim icount As Integer
                    icount = cmd.ExecuteNonQuery()
                    Dim cmd1 As OleDbCommand = New OleDbCommand("ALTER TABLE " & table_name & " DROP COLUMN NewCol", con)
                    Dim icount1 As Integer
                    icount1 = cmd1.ExecuteNonQuery()

                    ' Every table except dev_names is then copied into a companion table. The
                    ' companion's name drops the last three characters and appends temp, so
                    ' interface_details_new would become interface_details_temp. The companion is
                    ' emptied first and refilled with SELECT *, so its columns must line up with
                    ' the loaded table once NewCol is gone.
                    If table_name <> "dev_names" Then
                        vbaseTable = Microsoft.VisualBasic.Left(table_name, Len(table_name) - 3)
                        vbaseTable = vbaseTable & "temp"
                        Dim cmd2 As OleDbCommand = New OleDbCommand("DELETE * from " & vbaseTable, con)
                        Dim icount2 As Integer
                        icount2 = cmd2.ExecuteNonQuery()
                        Dim cmd3 As OleDbCommand = New OleDbCommand("INSERT INTO " & vbaseTable & " SELECT * FROM " & table_name, con)
                        Dim icount3 As Integer
                        icount3 = cmd3.ExecuteNonQuery()

                    End If
                End If
                ' A header such as <dev_names> trims to dev_names. Only one character is removed
                ' at each end, so any text before the "<" stays in the name.
                table_name = Microsoft.VisualBasic.Left(vstrline, Len(vstrline) - 1)
                table_name = Microsoft.VisualBasic.Right(table_name, Len(table_name) - 1)
                ' Each section starts from an emptied table with NewCol added and row 1 inserted,
                ' so the section's first field lines update that row.
                Dim cmd4 As OleDbCommand = New OleDbCommand("ALTER TABLE " & table_name & " ADD COLUMN NewCol Number", con)
                Dim icount4 As Integer
                icount4 = cmd4.ExecuteNonQuery()
                Dim cmd5 As OleDbCommand = New OleDbCommand("DELETE * from " & table_name, con)
                Dim icount5 As Integer
                icount5 = cmd5.ExecuteNonQuery()
                done = False
                i = 1
                Dim cmd6 As OleDbCommand = New OleDbCommand("INSERT INTO " & table_name & " (NewCol) VALUES (" & i & ")", con)
                Dim icount6 As Integer
                icount6 = cmd6.ExecuteNonQuery()
            End If
        Loop
        ' The final section has no following header, so its close-out runs here; if no header was
        ' ever read, done is still True and nothing runs.
        If done = False Then
            Dim cmd As OleDbCommand = New OleDbCommand("DELETE * from " & table_name & " where  NewCol = " & i, con)
            Dim icount As Integer
            icount = cmd.ExecuteNonQuery()
            Dim cmd1 As OleDbCommand = New OleDbCommand("ALTER TABLE " & table_name & " DROP COLUMN NewCol", con)
            Dim icount1 As Integer
            icount1 = cmd1.ExecuteNonQuery()
            If table_name <> "dev_names" Then
                vbaseTable = Microsoft.VisualBasic.Left(table_name, Len(table_name) - 3)
                vbaseTable = vbaseTable & "temp"
                Dim cmd2 As OleDbCommand = New OleDbCommand("DELETE * from " & vbaseTable, con)
                Dim icount2 As Integer
                icount2 = cmd2.ExecuteNonQuery()
                Dim cmd3 As OleDbCommand = New OleDbCommand("INSERT INTO " & vbaseTable & " SELECT * FROM " & table_name, con)
                Dim icount3 As Integer
                icount3 = cmd3.ExecuteNonQuery()
            End If
        End If

        Finally
            FileClose(ofile)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when identifier_value is the highest assigned address among the interfaces
    ''' of the device that owns that address, leaving out rows for the device named by
    ''' system_device. Otherwise it appends "/router-id is not found" to cmd_status instead of
    ''' replacing the message.
    ''' </summary>
    Private Function routerid_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim buddy As String = ""
        Dim dr6 As OleDbDataReader
        Dim cmd8 As OleDbCommand
        Dim cmd7 As OleDbCommand
        Dim split1() As String
        Dim split2() As String
        Dim short1 As String
        Dim short2 As String
        Dim i As Integer

        routerid_checking_forhost = False
        ' The subquery finds the dev_num that owns the given address, and the outer query lists
        ' that device's other non-'UA' addresses; if the address belongs to system_device itself,
        ' no rows come back.
        cmd8 = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd8.Parameters.AddWithValue("@device", system_device & "")
        cmd8.Parameters.AddWithValue("@ip", identifier_value & "")
        dr6 = cmd8.ExecuteReader
        ' The first row seeds buddy so that the scan below has a starting value to compare
        ' against.
        If dr6.HasRows Then
            dr6.Read()
            buddy = dr6("interface_ip")
        End If
        dr6.Close()
        ' The same query runs again to walk every row, because the first reader was closed after
        ' reading only one.
        cmd7 = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd7.Parameters.AddWithValue("@device", system_device & "")
        cmd7.Parameters.AddWithValue("@ip", identifier_value & "")
        dr6 = cmd7.ExecuteReader
        While dr6.Read()
            split1 = Split(buddy, ".")
            split2 = Split(dr6("interface_ip"), ".")
            If UBound(split1) = 3 And UBound(split2) = 3 Then
                short1 = split1(0).PadLeft(3, "0"c)
                short2 = split2(0).PadLeft(3, "0"c)
                For i = 1 To 3
                    short1 = short1 & split1(i).PadLeft(3, "0"c)
                    short2 = short2 & split2(i).PadLeft(3, "0"c)
                Next i
                If short1 < short2 Then
                    buddy = dr6("interface_ip")
                End If
            End If
        End While
        dr6.Close()
        ' With no matching rows, buddy stays empty, so the check fails for any non-empty value.
        If buddy = identifier_value Then
            routerid_checking_forhost = True
        Else
            cmd_status = cmd_status & "/router-id is not found"
        End If
    End Function
    ''' <summary>
    ''' Accepts a list of words joined by the literal text SPACE. Each word may hold only letters,
    ''' digits and hyphens and may be at most 255 characters long. The first failing word ends the
    ''' scan with False; otherwise the result is True once at least one non-empty word has been
    ''' checked.
    ''' </summary>
    Private Function policyname_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim string1 As String
        Dim splitstring() As String
        Dim i, j, k As Integer
        Dim working As Boolean

        policyname_checking_forhost = False
        ' Appending the separator guarantees a trailing empty element, which the loop's UBound - 1
        ' bound skips: "abcSPACEdef" splits into "abc", "def" and "". Split compares
        ' case-sensitively here.
        identifier_value = identifier_value & "SPACE"
        splitstring = Split(identifier_value, "SPACE")
        For k = 0 To UBound(splitstring) - 1
            string1 = splitstring(k)
            If splitstring(k) <> "" Then
                For i = 1 To Len(splitstring(k))
                    ' Each pass reads the code of string1's first character and then drops that
                    ' character, walking the word left to right. Codes 48-57, 65-90, 97-122 and 45
                    ' are the digits, the upper- and lower-case letters and the hyphen.
                    j = Asc(Microsoft.VisualBasic.Left(string1, 1))
                    If (j >= 48 And j <= 57) Or (j >= 65 And j <= 90) Or (j >= 97 And j <= 122) Or (j = 45) Then
                        working = True
                    Else
                        working = False
                        Exit For
                    End If
                    string1 = Microsoft.VisualBasic.Right(string1, (Len(string1) - 1))
                Next i

                policyname_checking_forhost = False
                If Len(splitstring(k)) <= 255 And working Then
                    policyname_checking_forhost = True
                Else
                    Exit For
                End If
            End If
        Next k

    End Function
    ''' <summary>
    ''' Accepts either a dotted four-part address or a short host name. ping_host ends True only
    ''' when the value is taken as a host name; it stays False for an address or a rejected value.
    ''' </summary>
    Private Function ipaddress_format_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim string1 As String
        Dim short1 As Integer
        Dim splitstring() As String
        Dim i, j As Integer
        Dim working As Boolean

        ipaddress_format_checking_forhost = False
        splitstring = Split(identifier_value, ".")
        ping_host = False
        If UBound(splitstring) = 3 Then
            For i = 0 To UBound(splitstring)
                ' The result is reset for every octet, so a single bad part leaves False. An empty
                ' octet, as in 10..0.1, never enters the character loop, leaves working False and
                ' fails.
                ipaddress_format_checking_forhost = False
                string1 = splitstring(i)
                working = False
                For j = 1 To Len(splitstring(i))
                    short1 = Asc(Microsoft.VisualBasic.Left(string1, 1))
                    If short1 >= 48 And short1 <= 57 Then
                        working = True
                    Else
                        working = False
                        Exit For
                    End If
                    string1 = Microsoft.VisualBasic.Right(string1, (Len(string1) - 1))
                Next j
                If working Then
                    ' The string is compared with integers numerically, so 255 and 010 pass while
                    ' 256 fails.
                    If splitstring(i) >= 0 And splitstring(i) <= 255 Then
                        ipaddress_format_checking_forhost = True
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next i
        End If

        If ipaddress_format_checking_forhost = False Then
            ping_host = False
            string1 = identifier_value
            For j = 1 To Len(identifier_value)
                short1 = Asc(Microsoft.VisualBasic.Left(string1, 1))
                If (short1 >= 48 And short1 <= 57) Or (short1 >= 65 And short1 <= 90) Or (short1 >= 97 And short1 <= 122) Then
                    working = True
                Else
                    working = False
                    Exit For
                End If
                string1 = Microsoft.VisualBasic.Right(string1, (Len(string1) - 1))
            Next j
            ipaddress_format_checking_forhost = False
            If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And working Then
                ipaddress_format_checking_forhost = True
                ping_host = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts a whole number from 1 to 255, except that the &lt;deadinterval_sec&gt; identifier
    ''' allows up to 65535; for example, 300 passes only for that identifier.
    ''' </summary>
    Private Function downupsecdeadinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        downupsecdeadinterval_checking = False
        If number_check(identifier_value) Then
            If identifier_value >= 1 And identifier_value <= 255 And identifier <> "<deadinterval_sec>" Then
                downupsecdeadinterval_checking = True
            ElseIf identifier_value >= 1 And identifier_value <= 65535 And identifier = "<deadinterval_sec>" Then
                downupsecdeadinterval_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 to 240; for example, 32 passes while 250 and 256 fail.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim num As Long
        Dim i As Integer
        stpinterface_priority_checking = False
        If number_check(identifier_value) Then
            If identifier_value = 0 Then
                stpinterface_priority_checking = True
            ElseIf identifier_value > 0 Then
                For i = 1 To 15
                    num = 16 * i
                    ' Converting to a string and back into the Long leaves the value unchanged, so
                    ' the comparison below stays numeric.
                    num = CStr(num)
                    If identifier_value = num Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next i
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 4096 up to 61440, which is 4096 × 15. For example, 12288 = 4096 ×
    ''' 3 passes while 5000 fails.
    ''' </summary>
    Private Function bridgepriority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim num As Long
        Dim power As Long
        Dim i As Integer
        power = 4096
        bridgepriority_checking = False
        If number_check(identifier_value) Then
            If identifier_value >= 0 And identifier_value <= 61440 Then
                If identifier_value = 0 Or identifier_value = 4096 Then
                    bridgepriority_checking = True
                ElseIf identifier_value > 4096 Then
                    ' Starting at 2 covers 8192 upward, since 4096 itself was accepted above;
                    ' values from 1 to 4095 match neither branch and fail.
                    For i = 2 To 15
                        num = 0
                        num = power * i
                        num = CStr(num)
                        If identifier_value = num Then
                            bridgepriority_checking = True
                            Exit For
                        End If
                    Next i
                End If
            End If
        End If
    End Function
    Private Function maxage_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        maxage_checking = False
        If number_check(identifier_value) Then
            ' Accepts a whole number from 6 to 40 inclusive.
            If identifier_value >= 6 And identifier_value <= 40 Then
                maxage_checking = True
            End If
        End If
    End Function
    Private Function hellotime_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        hellotime_checking = False
        If number_check(identifier_value) Then
            ' Accepts a whole number from 1 to 10 inclusive.
            If identifier_value >= 1 And identifier_value <= 10 Then
                hellotime_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' The limits depend on device_cat: the first pair of models allows 0 to 18.6 and the second
    ''' pair allows 0 to 30, and any other model always fails. IsNumeric lets decimal values such as
    ''' 15.4 through.
    ''' </summary>
    Private Function maxpowerwatt_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        maxpowerwatt_checking = False
        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 18.6) Then
                maxpowerwatt_checking = True
            End If
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 30) Then
                maxpowerwatt_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Expects low-high with both ends between 0 and 4096 and high not below low: 10-20 passes,
    ''' while 20-10 and a lone 5 fail. Only the first two parts are checked, so 1-2-3 passes.
    ''' </summary>
    Private Function vlanidlowhigh_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim splitstring() As String
        vlanidlowhigh_checking = False
        splitstring = Split(identifier_value, "-")

        If UBound(splitstring) > 0 Then
            If IsNumeric(splitstring(0)) Then
                If splitstring(0) >= 0 And splitstring(0) <= 4096 Then
                    If IsNumeric(splitstring(1)) Then
                        If splitstring(1) >= 0 And splitstring(1) <= 4096 Then
                            ' CDbl forces a numeric comparison; compared as strings, 9-10 would
                            ' look descending.
                            If CDbl(splitstring(1)) < CDbl(splitstring(0)) Then
                                vlanidlowhigh_checking = False
                            Else
                                vlanidlowhigh_checking = True
                            End If
                        End If
                    End If
                End If
            End If
        Else
            vlanidlowhigh_checking = False
        End If
    End Function
    ''' <summary>
    ''' Expects vlan.&lt;unit&gt;. The unit after the first dot is checked with
    ''' checkforlogicaintnumber before the prefix, so an unknown unit sets the error message even
    ''' when the prefix is wrong. A known unit with another prefix fails silently, and so does a
    ''' value without a dot.
    ''' </summary>
    Private Function vlanlogicalinterface_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim splitstring() As String
        vlanlogicalinterface_checking = False
        splitstring = Split(identifier_value, ".")

        If UBound(splitstring) > 0 Then
            If checkforlogicaintnumber(splitstring(1)) = False Then
                vlanlogicalinterface_checking = False
                cmd_status = "This logical interface number doesnt exist, first configure it"
            Else
                If splitstring(0) = "vlan" Then
                    vlanlogicalinterface_checking = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts 1 to 255 characters made of letters, digits, hyphens and periods; an empty value
    ''' skips the loop, leaves working False and fails.
    ''' </summary>
    Private Function vlanname_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim string1 As String
        Dim i, j As Integer
        Dim working As Boolean
        string1 = identifier_value
        For i = 1 To Len(identifier_value)
            j = Asc(Microsoft.VisualBasic.Left(string1, 1))
            If (j >= 48 And j <= 57) Or (j >= 65 And j <= 90) Or (j >= 97 And j <= 122) Then
                working = True
            ElseIf j = 45 Or j = 46 Then
                working = True
            Else
                working = False
                Exit For
            End If
            string1 = Microsoft.VisualBasic.Right(string1, (Len(string1) - 1))
        Next i
        vlanname_checking = False
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And working Then
            vlanname_checking = True
        End If
    End Function
    ''' <summary>
    ''' all, in any letter case, passes when checkforvlanentry reports an entry, and a number passes
    ''' when that VLAN id exists. Anything else is looked up as a VLAN name, and only that name path
    ''' sets an error message on failure.
    ''' </summary>
    Private Function vlanidnameall_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanidnameall_checking = False
        If StrComp(identifier_value, "all", vbTextCompare) = 0 Then
            If checkforvlanentry() Then
                vlanidnameall_checking = True
            End If
        ElseIf number_check(identifier_value) Then
            If checkforvlanexists(identifier_value) Then
                vlanidnameall_checking = True
            End If
        Else
            If check_vlanname_exists(identifier_value) Then
                vlanidnameall_checking = True
            Else
                cmd_status = "vlan name or vlan id doesn't exist or there is no entry in the vlan database"
                vlanidnameall_checking = False
            End If
        End If
    End Function
    ''' <summary>
    ''' A non-numeric value fails silently; a number with no matching VLAN also sets the "doesn't
    ''' exist" message.
    ''' </summary>
    Private Function vlanidnumber_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanidnumber_checking = False
        If number_check(identifier_value) Then
            If checkforvlanexists(identifier_value) Then
                vlanidnumber_checking = True
            Else
                cmd_status = "Vlan number doesn't exist"
                vlanidnumber_checking = False
            End If
        End If
    End Function
    ''' <summary>
    ''' The rules depend on the command word in commands(0). For show, the id must lie from 0 to
    ''' 4095 and already exist, though 1 is accepted without a lookup. For any other command the id
    ''' is a new one: it must lie in the model's range, must not be 1 and must not already exist.
    ''' </summary>
    Private Function vlanid_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanid_checking = False
        If commands(0) = "show" Then
            If number_check(identifier_value) Then
                If identifier_value >= 0 And identifier_value <= 4095 Then
                    If identifier_value = 1 Then
                        vlanid_checking = True
                    Else
                        If Not checkforvlanexists(identifier_value) Then
                            vlanid_checking = False
                            cmd_status = "This vlan number doesn't exist in vlan database"
                        Else
                            vlanid_checking = True
                        End If
                    End If

                End If
            End If
        Else
            If number_check(identifier_value) Then
                ' The first pair of models limits new ids to 1 through 1024. The result is set
                ' True once the range check passes, then cleared if the id is 1 or already in use,
                ' each case with its own message.
                If device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
                    If identifier_value >= 1 And identifier_value <= 1024 Then
                        vlanid_checking = True

                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            vlanid_checking = False
                        Else
                            If checkforvlanexists(identifier_value) Then
                                cmd_status = "This Vlan number already exists,give a different number"
                                vlanid_checking = False
                            End If
                        End If
                    End If
                ElseIf device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" _
                    Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                    ' These models allow ids up to 4094. Models not listed here are always
                    ' rejected with no message.
                    If identifier_value >= 1 And identifier_value <= 4094 Then
                        vlanid_checking = True
                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            vlanid_checking = False
                        Else
                            If checkforvlanexists(identifier_value) Then
                                cmd_status = "This Vlan number already exists,give a different number"
                                vlanid_checking = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    Private Function interface_keepaliveinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        interface_keepaliveinterval_checking = False
        If number_check(identifier_value) Then
            ' Accepts a whole number from 1 to 32767.
            If identifier_value >= 1 And identifier_value <= 32767 Then
                interface_keepaliveinterval_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts a number that may be followed by one lower-case unit letter, k, m or g, which is
    ''' removed before number_check: 100m checks 100, while 100M is passed to number_check whole.
    ''' </summary>
    Private Function interface_bandwidth_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim decision_int As String
        interface_bandwidth_checking = False
        ' InStrRev equals the length only when the letter is the last character, so a letter
        ' elsewhere, as in 1m0, is left in place.
        If InStrRev(identifier_value, "k") = Len(identifier_value) Or InStrRev(identifier_value, "m") = Len(identifier_value) Or InStrRev(identifier_value, "g") = Len(identifier_value) Then
            decision_int = Microsoft.VisualBasic.Left(identifier_value, (Len(identifier_value) - 1))
        Else
            decision_int = identifier_value
        End If
        If number_check(decision_int) Then
            interface_bandwidth_checking = True
        End If
    End Function
    ''' <summary>
    ''' The interface type is the text of commands(1) before its first hyphen, for example ge from
    ''' ge-0/0/1. The "so" type accepts OC3, OC12 or OC48 in any case; fe, ge, se and fxp0 accept
    ''' only 10m or 100m; every other type returns False.
    ''' </summary>
    Private Function interface_speed_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim splitstring() As String
        Dim vinterface As String
        Dim remaining_part As String
        splitstring = Split(commands(1), "-")
        If UBound(splitstring) > 0 Then
            vinterface = splitstring(0)
        Else
            vinterface = splitstring(0)
        End If
        ' remaining_part is the value without its last character; it must equal 10 or 100 and the
        ' dropped character must be a lower-case m, so 1000m fails.
        remaining_part = Microsoft.VisualBasic.Left(identifier_value, (Len(identifier_value) - 1))

        If vinterface = "so" Then
            If StrComp(identifier_value, "OC3", vbTextCompare) = 0 Or StrComp(identifier_value, "OC12", vbTextCompare) = 0 Or StrComp(identifier_value, "OC48", vbTextCompare) = 0 Then
                interface_speed_checking = True
            End If
        ElseIf vinterface = "fe" Or vinterface = "ge" Or vinterface = "se" Or vinterface = "fxp0" Then
            If number_check(remaining_part) Then
                interface_speed_checking = False
                If Microsoft.VisualBasic.Left(identifier_value, (Len(identifier_value) - 1)) = 10 Or Microsoft.VisualBasic.Left(identifier_value, (Len(identifier_value) - 1)) = 100 Then
                    If Microsoft.VisualBasic.Right(identifier_value, 1) = "m" Then
                        interface_speed_checking = True
                    End If
                End If
            End If
        End If
    End Function
End Class
