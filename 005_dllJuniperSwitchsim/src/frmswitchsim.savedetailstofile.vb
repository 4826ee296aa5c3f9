' Writes the simulator's database tables, read over the OleDb connection con, into a text file
' already open under the VB file number passed in, and also rewrites "set" and "top" commands
' typed in configuration mode. Every save method runs its SELECT once only to learn the column
' count, closes that reader, runs it again and writes a "<table>" header, one "column : value"
' line per field and "[EOR]" after each row. No closing tag is written, so sections appear in the
' file in the order the save methods are called. set_check and top_check rebuild the typed command
' from the path held in the cmd_banner prompt, set mode to "cm" and pass the result to
' statementpath_check. Trim_spaces collapses tabs and runs of spaces into single spaces.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Convert
Imports System.Math
Imports System.IO.Ports

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unlike the other save methods, this one writes its header after the first reader is closed,
    ''' and it empties strjfilepath on the way out, so later code reading that field sees an empty
    ''' string.
    ''' </summary>
    Private Sub save_device_coordinatesto_file(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM hostnames", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        ' The result of Read is ignored: FieldCount is available whether or not a row exists, so
        ' an empty table still gets its header line and no rows.
        rd1.Read()
        Dim columns, i As Integer
        Dim data As String
        columns = rd1.FieldCount
        ' The reader must be closed before the second ExecuteReader, because an OleDb connection
        ' allows only one open data reader at a time and the second call would throw otherwise.
        rd1.Close()
        PrintLine(if1, "<hostnames>")
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM hostnames", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                ' Each field becomes its own line; for example, a column named A holding 5 gives
                ' "A : 5". With the & operator a DBNull value acts as an empty string, so a null
                ' field gives "A : " with nothing after the colon.
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            ' The column count is never written to the file, so this marker is the only thing that
            ' separates one row from the next.
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
        strjfilepath = ""
    End Sub
    Private Sub save_holdtime_tofile(if1 As Integer)
        ' Same two-reader pattern as the method above, minus the clearing of strjfilepath.
        Dim cmd1 As New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<interface_holdtime_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_BGP_negdetails_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<BGP_negdetails_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_bgp_details_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM BGP_details_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<BGP_details_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM BGP_details_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_poe_details_tofile(if1 As Integer)
        Dim cmd1 As New OleDbCommand("SELECT * FROM poe_details_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<poe_details_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM poe_details_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_ospf_neighbors_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<ospf_neighbors_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_ospf_interfaces_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<ospf_interfaces_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub

    Private Sub save_area_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM area_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<area_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM area_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_neighbors_pmt_tofile(if1 As Integer)
        Dim cmd1 As New OleDbCommand("SELECT * FROM neighbors_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<neighbors_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM neighbors_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_groups_pmt_tofile(if1 As Integer)

        ' The header tag uses exactly the table name in the query, gropus_pmt, as every section
        ' header does.
        Dim cmd1 As New OleDbCommand("SELECT * FROM gropus_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<gropus_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM gropus_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next

            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()

    End Sub
    Private Sub save_then_actions_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<then_actions_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_to_matchconditions_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<to_matchconditions_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_from_matchconditions_pmt_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<from_matchconditions_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_interface_details_pmt_tofile(if1 As Integer)
        ' Lower-case SQL keywords behave the same as the upper-case ones used in the other
        ' methods.
        Dim cmd1 As New OleDbCommand("select * from interface_details_pmt", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<interface_details_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("select * from interface_details_pmt", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_static_routes_pmt_tofile(if1 As Integer)
        Dim cmd1 As New OleDbCommand("select * from static_routes_pmt", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<static_routes_pmt>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("select * from static_routes_pmt", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_dev_modelinfotofile(if1 As Integer)
        Dim cmd1 As New OleDbCommand("select * from devmodel_info", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        PrintLine(if1, "<devmodel_info>")
        Dim columns, i As Integer
        columns = rd1.FieldCount
        rd1.Close()
        Dim data As String
        i = 0
        Dim cmdt As New OleDbCommand("select * from devmodel_info", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    Private Sub save_devnames_tofile(if1 As Integer)

        Dim cmd1 As New OleDbCommand("SELECT * FROM dev_names ", con)
        Dim rd1 As OleDbDataReader = cmd1.ExecuteReader
        rd1.Read()
        Dim columns, i As Integer
        Dim data As String
        ' Here the header is written while the first reader is still open; the order of the header
        ' and Close makes no difference to the file.
        PrintLine(if1, "<dev_names>")
        columns = rd1.FieldCount
        i = 0
        rd1.Close()
        Dim cmdt As New OleDbCommand("SELECT * FROM dev_names ", con)
        rd1 = cmdt.ExecuteReader
        Do While rd1.Read()
            For i = 0 To columns - 1
                data = rd1.GetName(i) & " : " & rd1(i)
                PrintLine(if1, data)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        rd1.Close()
    End Sub
    ''' <summary>
    ''' Prefixes the current edit path to a typed set command. Example: with cmd_banner "[edit
    ''' interfaces]" and cmd_typed "set ge-0/0/0 unit 0", cp1 becomes "interfaces" and
    ''' statementpath_check receives "set interfaces ge-0/0/0 unit 0".
    ''' </summary>
    Private Sub set_check(ByVal cmd_typed As String)
        Dim i As Integer
        Dim cmd_banner_params() As String
        Dim cmd_typed_params() As String
        Dim cp1 As String

        cp1 = ""
        cmd_response = ""
        ' cmd_banner must be at least two characters long: Left and Right throw on a negative
        ' length. The two calls strip the first and last characters, so "[edit interfaces]"
        ' becomes "edit interfaces".
        Dim cp As String = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        cmd_banner_params = Microsoft.VisualBasic.Split(Microsoft.VisualBasic.Right(cp, Len(cp) - 1), " ")
        ' Word 0 of the banner ("edit") is dropped and the rest is rejoined. At the top level the
        ' banner "[edit]" yields a single word, so cp1 stays "" and no path is added.
        If UBound(cmd_banner_params) > 0 Then
            cp1 = cmd_banner_params(1)
            For i = 2 To UBound(cmd_banner_params)
                cp1 = cp1 + " " + cmd_banner_params(i)
            Next
        End If
        cmd_typed_params = Microsoft.VisualBasic.Split(cmd_typed, " ")
        ' The typed text is rewritten only when it has more than one word. Its first word, the
        ' command itself, is then dropped. With no banner path, the remaining words alone become
        ' the command body.
        If UBound(cmd_typed_params) > 0 Then
            If cp1 <> "" Then
                cmd_typed = cp1
                For i = 1 To UBound(cmd_typed_params)
                    cmd_typed = cmd_typed + " " + cmd_typed_params(i)
                Next
            Else
                cmd_typed = cmd_typed_params(1)
                For i = 2 To UBound(cmd_typed_params)
                    cmd_typed = cmd_typed + " " + cmd_typed_params(i)
                Next
            End If
        End If

        ' The "set" keyword is put back in front of the rebuilt path, so statementpath_check
        ' always receives a string starting with "set ".
        cmd_typed = "set " + cmd_typed
        ' mode is set before statementpath_check runs, so that call sees configuration mode.
        mode = "cm"
        statementpath_check(cmd_typed)
        ' When up_config is set, the prompt is restored from cmd_banner_backup and the flag is
        ' cleared, so the restore happens once per raised flag.
        If up_config Then
            cmd_banner = cmd_banner_backup
            up_config = False
        End If
    End Sub
    ''' <summary>
    ''' Handles "top", which refers to the root of the configuration rather than the current edit
    ''' level. "top" alone resets the prompt to "[edit]"; "top edit ..." or "top set ..." is checked
    ''' from the root.
    ''' </summary>
    Public Sub top_check(ByVal cmd_typed As String)
        Dim i As Integer
        Dim cmd_typed_params() As String
        Dim cmd_banner_params() As String
        cmd_typed_params = Microsoft.VisualBasic.Split(cmd_typed, " ")
        ' A single word returns before cmd_banner is parsed, so the length rule for the banner
        ' only applies when more words follow.
        If UBound(cmd_typed_params) = 0 Then
            cmd_banner = "[edit]"
            not_bkspace = True
            Exit Sub
        End If
        cmd_response = ""
        ' Same bracket stripping as in set_check; the joined banner path is kept only inside this
        ' block and takes no part in the command passed on.
        Dim cp As String = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        cmd_banner_params = Microsoft.VisualBasic.Split(Microsoft.VisualBasic.Right(cp, Len(cp) - 1), " ")
        If UBound(cmd_banner_params) > 0 Then
            Dim cp1 As String = cmd_banner_params(1)
            For i = 2 To UBound(cmd_banner_params)
                cp1 = cp1 + " " + cmd_banner_params(i)
            Next
        End If
        ' The leading "top" is removed only when at least three words were typed and word 1 is
        ' "edit" or "set". Otherwise cmd_typed is passed on unchanged.
        If UBound(cmd_typed_params) > 0 Then
            If UBound(cmd_typed_params) > 1 Then
                If cmd_typed_params(1) = "edit" Or cmd_typed_params(1) = "set" Then
                    cmd_typed = cmd_typed_params(1)
                    For i = 2 To UBound(cmd_typed_params)
                        cmd_typed = cmd_typed + " " + cmd_typed_params(i)
                    Next
                End If
            End If
        End If
        mode = "cm"
        ' And does not short-circuit, so statementpath_check runs for "set" commands as well. The
        ' prompt changes only when the check returns True and word 1 is "edit".
        ' cmd_typed_params(1) exists here because the single-word case exited earlier.
        If statementpath_check(cmd_typed) = True And cmd_typed_params(1) = "edit" Then
            cmd_banner = "[edit"
            ' The new prompt is built from the ten slots commands(0) to commands(9), skipping
            ' empty ones. For example, with only commands(0) = "protocols" and commands(1) =
            ' "ospf" filled, the prompt becomes "[edit protocols ospf]".
            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner + " " + commands(i)
                End If
            Next

            cmd_banner = cmd_banner + "]"
        End If


    End Sub
    ''' <summary>
    ''' Returns query with tabs turned into spaces and each run of spaces reduced to one. Example:
    ''' "show" &amp; vbTab &amp; vbTab &amp; "interfaces   terse " becomes "show interfaces   terse
    ''' " after the tab pass and "show interfaces terse" after the space pass.
    ''' </summary>
    Public Function Trim_spaces(ByVal query As String) As String
        Dim strarr() As String
        Dim str As String
        Dim i As Integer

        ' Exit Function leaves the return value unset, so an empty query returns Nothing rather
        ' than "".
        If query = "" Then Exit Function
        ' Consecutive tabs produce empty pieces, and these are skipped. The first piece is kept as
        ' is, even when empty, so a leading tab turns into a single leading space.
        strarr = Microsoft.VisualBasic.Split(query, vbTab)
        str = strarr(0)
        For i = 1 To UBound(strarr)
            If strarr(i) = "" Then
            ElseIf Asc(strarr(i)) <> 9 Then
                str = str + " " + strarr(i)
            End If
        Next
        ' If the tab pass left only an empty first piece, for example when query is a single tab,
        ' the space pass is skipped and "" is returned.
        If str <> "" Then
            ' Split without a delimiter splits on spaces. Trailing spaces become empty pieces and
            ' are dropped, while a leading run of spaces becomes one leading space, because the
            ' empty first piece is kept.
            strarr = Microsoft.VisualBasic.Split(str)
            str = strarr(0)
            For i = 1 To UBound(strarr)
                If strarr(i) = "" Then
                ElseIf Asc(strarr(i)) <> 9 Then
                    str = str + " " + strarr(i)
                End If
            Next
        End If
        Return str
    End Function


End Class
