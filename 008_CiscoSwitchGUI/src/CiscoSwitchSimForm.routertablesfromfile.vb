Imports System.Data.OleDb
Imports System.IO

Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

#Region " routines to import database elements from a file "
    ''' <summary>
    ''' Copies the "Access list" section of the config file into access_list. Each value sits on its
    ''' own line, in the table's column order, and a line beginning with "EOR" closes a record and
    ''' inserts it. Reading stops at the "Extended Access list" line, which is where
    ''' ExtAclistfromfile begins. No delete runs first, so the new rows are added to whatever
    ''' access_list already holds.
    ''' </summary>
    Private Sub acclist_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        ' x is the column position of the next value line. It selects that column's type from
        ' typelist and goes back to 0 after each EOR.
        Dim x As Integer
        Dim flen As Integer
        ' typelist(i) holds the .NET type name of column i, such as "System.String", and is passed
        ' to configstr with the matching value line.
        Dim typelist() As String
        Dim inpos As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)

            Dim str2 As String

            Dim i As Integer
            Dim s1 As String

            ' Skips every line up to and including the "Access list" marker. If the marker is
            ' absent, the reader reaches the end of the file here, the record loop reads nothing
            ' and no row is inserted.
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "Access list" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from access_list", con)
            rdr = cmd.ExecuteReader
            ' The column list does not depend on this Read. GetName and GetFieldType describe the
            ' result's columns even when access_list has no rows, so an empty table still yields
            ' the full list.
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                ' For columns a, b and c this builds "a,b,c,", and the trailing comma is cut below
                ' to give "a,b,c".
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' Lines are trimmed before the comparison, so an indented end marker still
                ' matches.
                If str2 = "Extended Access list" Then
                    Exit Do
                Else
                End If
                ' InStr is 1-based, so only a line that starts with "EOR" ends a record. "EOR"
                ' found later in a line is kept as an ordinary value.
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then
                    ' A record needs at least one value. An EOR straight after another EOR leaves
                    ' fstr2 empty, Len minus one is -1, and Strings.Left raises an
                    ' ArgumentException for a negative length.
                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","
                    ' The VALUES list is the configstr output joined by commas and placed straight
                    ' into the SQL text. A record with fewer value lines than the table has
                    ' columns therefore gives an INSERT whose column and value counts differ.
                    cmd = New OleDbCommand("insert into access_list(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    ' A blank line inside a section is not skipped. It is converted like any other
                    ' value and uses up a column. More value lines than columns before an EOR push
                    ' x past flen, and typelist(x) goes out of range.
                    s1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + s1 & ","
                    x = x + 1
                End If


            Loop

            Finally
                ' Values read after the last EOR, before the end marker or the end of the file,
                ' are dropped without an insert.
                sr.Close()
            End Try
        Else
            ' When the file does not exist, access_list is left untouched.
            Return
        End If


    End Sub
    ''' <summary>
    ''' Copies the section between "Extended Access list" and "Named acl" into Ext_Aclist, using the
    ''' same one-value-per-line, EOR-terminated layout. This routine opens its own reader on the
    ''' file, so the lines it reads are fixed by the two markers and not by which import ran before
    ''' it. Existing Ext_Aclist rows are kept and the new ones are appended.
    ''' </summary>
    Private Sub ExtAclistfromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in Extended table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The start marker here is the end marker of acclist_fromfile, so the two sections
                ' sit back to back in the file.
                If str2 = "Extended Access list" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from Ext_Aclist", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' "Named acl" ends this section and starts the one read by named_acllist_fromfile.
                If str2 = "Named acl" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    ' Each EOR produces exactly one INSERT, so a section with three EOR lines adds
                    ' three rows to Ext_Aclist.
                    cmd = New OleDbCommand("insert into Ext_Aclist(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If

            Loop

            Finally
                sr.Close()
            End Try
        Else
            Return
        End If


    End Sub

    ''' <summary>
    ''' Loads Namd_Aclist from the lines between "Named acl" and "Named acl det". Rows are appended
    ''' to the table's current contents.
    ''' </summary>
    Private Sub named_acllist_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The comparison is exact equality on the trimmed line, so the later "Named acl
                ' det" marker is never taken for "Named acl".
                If str2 = "Named acl" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from Namd_Aclist", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The section closes at "Named acl det", the start marker of
                ' named_acllistdet_fromfile.
                If str2 = "Named acl det" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    ' Column names come from the live Namd_Aclist schema, so adding or reordering
                    ' a column in the database changes the number and order of values each record
                    ' in the file must supply.
                    cmd = New OleDbCommand("insert into Namd_Aclist(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If

            Loop

            Finally
                sr.Close()
            End Try
        Else
            Return
        End If


    End Sub
    ''' <summary>
    ''' Loads Namd_Aclist_Det from the lines between "Named acl det" and "MAC-Address Information".
    ''' As with the other access-list tables, nothing is deleted first, so repeated imports add rows
    ''' again.
    ''' </summary>
    Private Sub named_acllistdet_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' If the file has no "Named acl det" line, this loop consumes the whole file and
                ' the table gets no new rows.
                If str2 = "Named acl det" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from Namd_Aclist_Det", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' "MAC-Address Information" ends this section and is the start marker for
                ' mac_add_from_fileforrouter.
                If str2 = "MAC-Address Information" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    cmd = New OleDbCommand("insert into Namd_Aclist_Det(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If

            Loop

            Finally
                sr.Close()
            End Try
        Else
            Return
        End If


    End Sub
    ''' <summary>
    ''' Loads the ARP table from the "MAC-Address Information" section, which ends at
    ''' "IPV6-Information". Rows are appended, so ARP entries already in the table remain.
    ''' </summary>
    Private Sub mac_add_from_fileforrouter(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in ARP table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "MAC-Address Information" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from ARP", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The end marker is the start marker of IPv6info_fromfile.
                If str2 = "IPV6-Information" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    ' The text of each converted value goes into the INSERT unchanged, so its
                    ' formatting for the column type depends entirely on configstr.
                    cmd = New OleDbCommand("insert into ARP(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If

            Loop

            Finally
                sr.Close()
            End Try
        Else
            Return
        End If

    End Sub
    ''' <summary>
    ''' Replaces the contents of IPV_Info with the records between "IPV6-Information" and
    ''' "DHCP-Information". Unlike the access-list and ARP imports, it deletes every existing row
    ''' first.
    ''' </summary>
    Private Sub IPv6info_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "IPV6-Information" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from IPV_Info", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            ' The delete runs after the schema is read and before any record is parsed. It runs
            ' even when the start marker was not found, so a config file with no IPv6 section
            ' leaves IPV_Info empty.
            cmd = New OleDbCommand("delete * from IPV_Info", con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' Reading stops at "DHCP-Information", the start marker of DHCPinfo_fromfile.
                If str2 = "DHCP-Information" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    ' Access table names are not case-sensitive, so this INSERT reaches the same
                    ' table the SELECT and DELETE above use.
                    cmd = New OleDbCommand("insert into IPv_Info(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If


            Loop
            Finally
                sr.Close()
            End Try
        Else
            Return
        End If

    End Sub
    ''' <summary>
    ''' Replaces the contents of dhcp_info_tbl with the records between "DHCP-Information" and
    ''' "&lt;bgp information&gt;", after first deleting every existing row.
    ''' </summary>
    Private Sub DHCPinfo_fromfile(ByVal fname As String)
        Dim str2 As String
        Dim i As Integer
        Dim s1 As String
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "DHCP-Information" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            Dim str3 As String = "select * from dhcp_info_tbl"
            cmd = New OleDbCommand(str3, con)
            cmd.ExecuteNonQuery()
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            ' str3 is reused for each SQL statement. This delete clears the table before the first
            ' record is read, whether or not the section was found.
            str3 = "delete * from dhcp_info_tbl"
            cmd = New OleDbCommand(str3, con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The end marker includes the angle brackets, and the line must equal it exactly
                ' after trimming.
                If str2 = "<bgp information>" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then
                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","
                    ' For a table with columns a and b and a record of two values, str3 becomes
                    ' "insert into dhcp_info_tbl(a,b) values(v1,v2)", where v1 and v2 are the
                    ' configstr results.
                    str3 = "insert into dhcp_info_tbl(" & fstr1 & ") values(" & fstr2 & ")"

                    cmd = New OleDbCommand(str3, con)
                    cmd.ExecuteNonQuery()

                    fstr2 = ""
                    x = 0
                Else
                    s1 = configstr(str2, typelist(x))

                    fstr2 = fstr2 + s1 & ","
                    x = x + 1
                End If
            Loop
            Finally
                sr.Close()
            End Try
        Else
            Return
        End If


    End Sub
    Private Sub bgpinfo_fromfile(ByVal fname As String)
    End Sub
    Private Sub bgpneginfo_fromfile(ByVal fname As String)
    End Sub
    ''' <summary>
    ''' Replaces redist_tbl with the records between "route_redist_information" and
    ''' "device_coordinates", after first deleting all existing rows.
    ''' </summary>
    Private Sub routeredistinfo_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        If File.Exists(fname) Then
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Dim str2 As String


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "route_redist_information" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from redist_tbl", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            ' The delete comes before parsing, so a config file with no redistribution section
            ' still empties redist_tbl.
            cmd = New OleDbCommand("delete * from redist_tbl", con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' "device_coordinates" ends this section and starts the one read by
                ' devcoordinates_fromconfigfile.
                If str2 = "device_coordinates" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then

                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","

                    cmd = New OleDbCommand("insert into redist_tbl(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If

            Loop

            Finally
                sr.Close()
            End Try
        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' Replaces devicenames with the records between "device_coordinates" and "eigrp_asnum". It
    ''' then sets gblnopenexp from whether devicenames has any row.
    ''' </summary>
    Private Sub devcoordinates_fromconfigfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        If File.Exists(fname) Then
            Dim str2 As String
            Dim fs As New System.IO.FileStream(fname,
                    System.IO.FileMode.Open,
                    System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "device_coordinates" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from devicenames", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            ' Existing rows are removed before the section is parsed, so after the import
            ' devicenames holds only the records from this file.
            cmd = New OleDbCommand("delete * from devicenames", con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' The section closes at "eigrp_asnum", the start marker of eigrpasnum_fromfile.
                If str2 = "eigrp_asnum" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then
                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","
                    cmd = New OleDbCommand("insert into devicenames(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If


            Loop
            Finally
                sr.Close()
            End Try
        End If

        ' This check sits outside the File.Exists block, so it runs even when the file is missing.
        ' gblnopenexp then reflects whatever devicenames already holds: True with at least one
        ' row, False when the table is empty.
        cmd = New OleDbCommand("select * from devicenames", con)
        rdr = cmd.ExecuteReader
        If rdr.HasRows = False Then
            gblnopenexp = False ' if there is existing lab definition one needs to open it 
        Else
            gblnopenexp = True ' if there is existing lab definition one needs to open it 
        End If
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Replaces eigrp_asnum with the records between the "eigrp_asnum" marker and "dev_conntype".
    ''' All existing rows are deleted first.
    ''' </summary>
    Private Sub eigrpasnum_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        If File.Exists(fname) Then
            Dim str2 As String
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "eigrp_asnum" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from eigrp_asnum", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            ' The delete runs before parsing, even if the section is absent, so a missing section
            ' leaves eigrp_asnum empty.
            cmd = New OleDbCommand("delete * from eigrp_asnum", con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' "dev_conntype" ends this section and starts the one read by
                ' deviceconntype_fromfile.
                If str2 = "dev_conntype" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then
                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","
                    cmd = New OleDbCommand("insert into eigrp_asnum(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If


            Loop
            Finally
                sr.Close()
            End Try
        Else
            Return
        End If


    End Sub
    ''' <summary>
    ''' Replaces dev_conntype with the records between "dev_conntype" and "image_coordinates",
    ''' deleting all existing rows first.
    ''' </summary>
    Private Sub deviceconntype_fromfile(ByVal fname As String)
        Dim fstr2, fstr1 As String
        fstr1 = "" ' string containing list of column names in the table
        fstr2 = ""
        Dim x As Integer
        Dim flen As Integer
        Dim typelist() As String
        Dim inpos As Integer
        Dim str1 As String = "" ' contains one formatted value from the config file 
        Dim i As Integer

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        If File.Exists(fname) Then
            Dim str2 As String
            Dim fs As New System.IO.FileStream(fname,
                        System.IO.FileMode.Open,
                        System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)


            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "dev_conntype" Then
                    Exit Do
                Else
                End If
            Loop

            Try
            ' first retrieve the column names fromm the database
            cmd = New OleDbCommand("select * from dev_conntype", con)
            rdr = cmd.ExecuteReader
            rdr.Read()
            flen = rdr.FieldCount - 1
            ReDim typelist(flen)
            For i = 0 To flen
                fstr1 = fstr1 + rdr.GetName(i) & ","
                typelist(i) = rdr.GetFieldType(i).ToString
            Next
            rdr.Close()
            fstr1 = Strings.Left(fstr1, Len(fstr1) - 1) ' remove the last redundant ","
            x = 0
            cmd = New OleDbCommand("delete * from dev_conntype", con)
            cmd.ExecuteNonQuery()
            Do While sr.Peek <> -1
                str2 = sr.ReadLine
                str2 = Trim(str2)
                ' "image_coordinates" is also the marker that exppathfromfile looks for.
                If str2 = "image_coordinates" Then
                    Exit Do
                Else
                End If
                inpos = InStr(str2, "EOR")

                If inpos = 1 Then
                    fstr2 = Strings.Left(fstr2, Len(fstr2) - 1) ' remove the last redundant ","
                    cmd = New OleDbCommand("insert into dev_conntype(" & fstr1 & ") values(" & fstr2 & ")", con)
                    cmd.ExecuteNonQuery()
                    fstr2 = ""
                    x = 0
                Else
                    str1 = configstr(str2, typelist(x))
                    fstr2 = fstr2 + str1 & ","
                    x = x + 1
                End If


            Loop
            Finally
                sr.Close()
            End Try
        Else
            Return
        End If

    End Sub
    ''' <summary>
    ''' Reads the lines after "image_coordinates" into expfilepath and then shortens the path so
    ''' that it begins at a "labs" or "def_switchsim" folder, with a leading backslash. No database
    ''' table is touched. If the file does not exist, expfilepath keeps its previous value.
    ''' </summary>
    Private Sub exppathfromfile(ByVal fname As String)
        Dim str2 As String = "" ' contains one line from the config file 
        Dim pos1 As Integer
        Dim pos2 As Integer

        If File.Exists(fname) Then
            'expfilepath receives the path to the export file
            Dim fs As New System.IO.FileStream(fname,
                      System.IO.FileMode.Open,
                      System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs)

            Do While sr.Peek <> -1

                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "image_coordinates" Then
                    Exit Do
                Else

                End If

            Loop

            ' Stops at the first blank line or at the end of the file. Each non-empty line
            ' overwrites expfilepath, so the last one before the blank is kept. If no line follows
            ' the marker, expfilepath is not changed.
            Do While sr.Peek <> -1

                str2 = sr.ReadLine
                str2 = Trim(str2)
                If str2 = "" Then Exit Do
                expfilepath = str2

            Loop
            sr.Close()
            ' For "C:\work\labs\lab1.exp", "labs" is found at position 9, Mid gives
            ' "labs\lab1.exp", and the result becomes "\labs\lab1.exp".
            pos1 = InStr(expfilepath, "labs")
            pos2 = InStr(expfilepath, "def_switchsim")

            If pos1 > 0 Then
                expfilepath = Mid(expfilepath, pos1)
                expfilepath = "\" & expfilepath
            End If
            ' The position is taken again because the cut above has shifted the text.
            ' "C:\labs\def_switchsim\x" first becomes "\labs\def_switchsim\x", and "def_switchsim"
            ' is now found at position 7.
            pos2 = InStr(expfilepath, "def_switchsim")

            ' Continuing that example, Mid from position 7 gives "def_switchsim\x", so expfilepath
            ' ends as "\def_switchsim\x". A path with neither folder name is left exactly as read.
            If pos2 > 0 Then
                expfilepath = Mid(expfilepath, pos2)
                expfilepath = "\" & expfilepath
            End If

        End If
    End Sub

#End Region

End Class
