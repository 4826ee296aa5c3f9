' Serializes the simulator's configuration tables, read through the module's OleDb Connection,
' into a text file opened by Visual Basic file number, one section per table. Every routine
' follows the same two-pass pattern: a first query yields the column count and lets the routine
' write a '<table>' header, then a second run of the same query walks all rows. Each row becomes
' one 'column : value' line per column, followed by an '[EOR]' line. No closing tag is written, so
' a section runs until the next header or the end of the file. The caller must have Connection
' open and if1 opened for output, and sections appear in the order the routines are called.
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D

Partial Module modsim

    ''' <summary>
    ''' Writes DHCP_Details_pmt as one section. With 2 columns and 3 rows the output is the header
    ''' plus three blocks of 2 field lines and an [EOR], 1 + 3 × 3 = 10 lines in all. With no rows,
    ''' only the header line is written.
    ''' </summary>
    Private Sub save_dhcp_detailstofile(ByVal if1 As Integer)
        'Saves the DHCP details
        Const proc As String = "save_dhcp_detailstofile"
        Dim com As OleDbCommand
        ' This first reader exists only to supply FieldCount; its row data is never used.
        com = New OleDbCommand("SELECT * FROM  DHCP_Details_pmt", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        ' The Boolean from Read is ignored, so the header below is printed even when the table is
        ' empty. FieldCount does not depend on a row having been read.
        reader.Read()
        PrintLine(if1, "<DHCP_Details_pmt>")
        Fc = reader.FieldCount
        ' Closing here, before the command is replaced, means the second ExecuteReader runs with
        ' no earlier reader still open on the shared Connection.
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM DHCP_Details_pmt", Connection)
        ' A fresh reader is needed because the first one already consumed the first row, and
        ' reusing it would drop that row from the file.
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                ' GetName supplies the column name, so each line is self-describing and fields
                ' appear in the table's column order. The value is turned into text by the &
                ' operator.
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            ' [EOR] closes each record; without it, the field lines of consecutive rows would run
            ' together in the file.
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes ACLfilterinout_pmt in the same header, field-line and [EOR] layout; 3 columns and 4
    ''' rows give 1 + 4 × (3 + 1) = 17 lines.
    ''' </summary>
    Private Sub save_acl_interfaceto_file(ByVal if1 As Integer)
        'Saves the Access Table to file
        Const proc As String = "save_acl_interfaceto_file"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM  ACLfilterinout_pmt", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<ACLfilterinout_pmt>")
        ' Fc is read once from the first reader and reused in the loop, which holds because both
        ' commands run the identical SELECT and so return the same columns.
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM ACLfilterinout_pmt", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            ' One [EOR] is written per row, so the number of [EOR] lines in this section equals
            ' the row count of ACLfilterinout_pmt.
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes BGP_details_pmt as a section headed by &lt;BGP_details_pmt&gt;; the header text
    ''' repeats the queried table name exactly.
    ''' </summary>
    Private Sub save_bgp_details_tofile(ByVal if1 As Integer)
        'Saves the BGP details
        Const proc As String = "save_bgp_details_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM BGP_details_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        ' The header goes out after Read but regardless of its result, so an empty BGP table still
        ' leaves a bare header in the file.
        PrintLine(if1, "<BGP_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM BGP_details_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                ' The inner loop runs Fc times per row, so a 5-column table yields 5 field lines
                ' before each [EOR].
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes poe_details_pmt. If the query fails, for example because the table is absent, the
    ''' exception from ExecuteReader leaves this routine before any header is written.
    ''' </summary>
    Private Sub save_poe_details_tofile(ByVal if1 As Integer)
        'Saves the PoE details
        Const proc As String = "save_poe_details_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM poe_details_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<poe_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        ' This uses the same statement text as the first command, so the loop sees exactly the
        ' columns that Fc counted.
        com = New OleDbCommand("SELECT * FROM poe_details_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes poe_intdetails_pmt. Rows come out in whatever order the provider returns them, since
    ''' the SELECT has no ORDER BY.
    ''' </summary>
    Private Sub save_poe_intdetails_tofile(ByVal if1 As Integer)
        'Saves the PoE interface details
        Const proc As String = "save_poe_intdetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM poe_intdetails_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<poe_intdetails_pmt>")
        ' FieldCount is captured before Close because a closed reader's members can no longer be
        ' read.
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM poe_intdetails_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes ospf_neighbors_pmt, appending it at the current position of file if1 after whatever
    ''' sections the caller wrote before.
    ''' </summary>
    Private Sub save_ospf_neighbors_pmt_tofile(ByVal if1 As Integer)
        'Saves the OSPF neighbors
        Const proc As String = "save_ospf_neighbors_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        ' The header precedes all field lines, so anything reading the file can tell which table
        ' the following records belong to.
        PrintLine(if1, "<ospf_neighbors_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes vlan_details_pmt; for a table with 4 columns and 0 rows, the section is the single
    ''' line &lt;vlan_details_pmt&gt;.
    ''' </summary>
    Private Sub save_vlan_details_tofile(ByVal if1 As Integer)
        'Saves the VLAN details
        Const proc As String = "save_vlan_details_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM vlan_details_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<vlan_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM vlan_details_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                ' Each line has the form 'column : value', with a space on both sides of the
                ' colon.
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes vlan_interfacedet_pmt. The table, and so the header, is vlan_interfacedet_pmt rather
    ''' than the spelling in the method name.
    ''' </summary>
    Private Sub save_vlan_interfacedetails_tofile(ByVal if1 As Integer)
        'Saves the interface VLAN Assignments
        Const proc As String = "save_vlan_interfacedetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<vlan_interfacedet_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", Connection)
        ' The second reader stays open for the whole loop and is closed only after the last row.
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes stp_interfacedet_pmt; 2 columns and 5 rows produce 5 × 3 = 15 record lines after the
    ''' header.
    ''' </summary>
    Private Sub save_stpinterfacedetails_tofile(ByVal if1 As Integer)
        'Saves the STP interface details
        Const proc As String = "save_stpinterfacedetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<stp_interfacedet_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                ' Item(j) reads by ordinal, matching GetName(j), so the name and value on a line
                ' come from the same column.
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes stp_details_pmt, using the same two-pass read as the STP interface section above.
    ''' </summary>
    Private Sub save_stpdetails_tofile(ByVal if1 As Integer)
        'Saves the STP details
        Const proc As String = "save_stpdetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM stp_details_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<stp_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM stp_details_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes vstp_details_pmt. Because the query is SELECT *, adding a column to the table adds a
    ''' field line to every record here without code changes.
    ''' </summary>
    Private Sub save_vstpdetails_tofile(ByVal if1 As Integer)
        'Saves the VSTP details
        Const proc As String = "save_vstpdetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM vstp_details_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<vstp_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM vstp_details_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Writes vstp_interfacedet_pmt; nothing marks where this section ends except the next
    ''' &lt;...&gt; header or the end of the file.
    ''' </summary>
    Private Sub save_vstpinterfacedetails_tofile(ByVal if1 As Integer)
        'Saves the VSTP interface details
        Const proc As String = "save_vstpinterfacedetails_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<vstp_interfacedet_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes ospf_interfaces_pmt; 6 columns and 2 rows give 1 + 2 × 7 = 15 lines.
    ''' </summary>
    Private Sub save_ospf_interfaces_pmt_tofile(ByVal if1 As Integer)
        'Saves the OSPF interfaces
        Const proc As String = "save_ospf_interfaces_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<ospf_interfaces_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes area_pmt. An empty table yields only &lt;area_pmt&gt;, whereas a table missing from
    ''' the database raises an exception instead.
    ''' </summary>
    Private Sub save_area_pmt_tofile(ByVal if1 As Integer)
        'Saves the ospf areas
        Const proc As String = "save_area_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM area_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<area_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM area_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes neighbors_pmt, a different table from ospf_neighbors_pmt, so both sections can appear
    ''' in one file.
    ''' </summary>
    Private Sub save_neighbors_pmt_tofile(ByVal if1 As Integer)
        'Saves the neighbors
        Const proc As String = "save_neighbors_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM neighbors_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<neighbors_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM neighbors_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes gropus_pmt. The query, and therefore the &lt;gropus_pmt&gt; header, use that spelling
    ''' rather than the one in the method name.
    ''' </summary>
    Private Sub save_groups_pmt_tofile(ByVal if1 As Integer)
        'Saves the groups
        Const proc As String = "save_groups_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM gropus_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<gropus_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM gropus_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes then_actions_pmt, with one [EOR]-terminated block per action row.
    ''' </summary>
    Private Sub save_then_actions_pmt_tofile(ByVal if1 As Integer)
        'Save Then Actions Settings
        Const proc As String = "save_then_actions_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM then_actions_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<then_actions_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM then_actions_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                ' Value text comes from concatenation, so numbers and dates appear in their
                ' default string form rather than a fixed format.
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes to_matchconditions_pmt in the same layout as the from_matchconditions_pmt section
    ''' below.
    ''' </summary>
    Private Sub save_to_matchconditions_pmt_tofile(ByVal if1 As Integer)
        'Saves the 'to' match conditions
        Const proc As String = "save_to_matchconditions_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<to_matchconditions_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes from_matchconditions_pmt; 4 columns and 3 rows give 1 + 3 × 5 = 16 lines.
    ''' </summary>
    Private Sub save_from_matchconditions_pmt_tofile(ByVal if1 As Integer)
        'Saves the 'from' match conditions
        Const proc As String = "save_from_matchconditions_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<from_matchconditions_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes interface_details_pmt; the lower-case SQL keywords make no difference to the query.
    ''' </summary>
    Private Sub save_interface_details_pmt_tofile(ByVal if1 As Integer)
        'Saves the Interfaces settings
        Const proc As String = "save_interface_details_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("select * from interface_details_pmt", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<interface_details_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("select * from interface_details_pmt", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes static_routes_pmt; each route row becomes one block ending in [EOR].
    ''' </summary>
    Private Sub save_static_routes_pmt_tofile(ByVal if1 As Integer)
        'Saves the static routes
        Const proc As String = "save_static_routes_pmt_tofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("select * from static_routes_pmt", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<static_routes_pmt>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("select * from static_routes_pmt", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Writes devmodel_info, the only table here without the _pmt suffix, under the header
    ''' &lt;devmodel_info&gt;.
    ''' </summary>
    Private Sub save_dev_modelinfotofile(ByVal if1 As Integer)
        'Saves the device model info
        Const proc As String = "save_dev_modelinfotofile"
        Dim com As OleDbCommand
        com = New OleDbCommand("select * from devmodel_info", Connection)
        Dim reader As OleDbDataReader = com.ExecuteReader()

        Dim sLine As String
        Dim Fc As Integer
        reader.Read()
        PrintLine(if1, "<devmodel_info>")
        Fc = reader.FieldCount
        reader.Close()
        Dim XXX As Integer = 0
        com = New OleDbCommand("select * from devmodel_info", Connection)
        reader = com.ExecuteReader()
        Do While (reader.Read())
            Dim j As Integer
            For j = 0 To Fc - 1
                sLine = reader.GetName(j) & " : " & reader.Item(j)
                PrintLine(if1, sLine)
            Next 'j
            PrintLine(if1, "[EOR]")
        Loop
        ' Closing the final reader leaves Connection free for whatever query the caller runs next.
        reader.Close()
    End Sub

End Module
