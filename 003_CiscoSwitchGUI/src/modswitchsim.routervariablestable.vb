' Holds the names of the switch, frame relay, OSPF, EIGRP and NAT tables. It rebuilds the switch
' variables table from config_template, empties eight fixed device tables, and rewrites WAN
' interface names into slot/port form. assigntblnameto_variable has to run before
' insertinto_routervariablestable, because the table name is joined into that routine's SQL. Every
' database routine runs its commands on the shared Connection, which must already be open.
Imports System.Data.OleDb

Partial Module modswitchsim
 
    ''' <summary>
    ''' Each name stays Nothing until assigntblnameto_variable sets it, so SQL built before then
    ''' would have no table name in it.
    ''' </summary>
    Public swvblestbl, SwitchDeviceTable, swiptbl, osdevtble, osiptbl, eidevtble, EigrpIpTable, frdevtble, friptble, _
           frmaptble, tbl_nat_dev, tbl_nat_inout As String

    ' The form and its dialogs name the connection and two table names con, swdevtbl and eiiptbl.
    ' They are the same objects as Connection, SwitchDeviceTable and EigrpIpTable.
    Public ReadOnly Property con As OleDbConnection
        Get
            Return Connection
        End Get
    End Property
    ''' <summary>
    ''' Setting swdevtbl renames the table that every later query through SwitchDeviceTable uses,
    ''' until assigntblnameto_variable resets it.
    ''' </summary>
    Public Property swdevtbl As String
        Get
            Return SwitchDeviceTable
        End Get
        Set(value As String)
            SwitchDeviceTable = value
        End Set
    End Property
    Public Property eiiptbl As String
        Get
            Return EigrpIpTable
        End Get
        Set(value As String)
            EigrpIpTable = value
        End Set
    End Property

    Private Sub insertinto_routervariablestable()
        Dim cmdinstnewtable, cmdins As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strtmpvariable As String

        ' The table is dropped and created again, so afterwards it holds only the current template
        ' variables: one row per config_template row, duplicates included.
        cmdinstnewtable = New OleDbCommand("DROP TABLE " & swvblestbl, Connection)
        cmdinstnewtable.ExecuteNonQuery()

        cmdinstnewtable = New OleDbCommand("CREATE TABLE " & swvblestbl & " " & "(Config_Variable TEXT)", Connection)
        cmdinstnewtable.ExecuteNonQuery()

        cmdins = New OleDbCommand("SELECT Config_Variable FROM config_template  ", Connection)
        dr = cmdins.ExecuteReader
        While dr.Read
            strtmpvariable = dr.Item(0)
            ' A new parameterized insert is built for each row. The reader still reads from the
            ' first command, so reassigning cmdins does not disturb it.
            cmdins = New OleDbCommand("INSERT INTO " & swvblestbl & " (Config_Variable) " & _
                                      "VALUES (?)", Connection)
            cmdins.Parameters.AddWithValue("@Config_Variable", strtmpvariable)
            cmdins.ExecuteNonQuery()
        End While
        dr.Close()
    End Sub

    Private Sub assigntblnameto_variable()
        swvblestbl = "switchvariables"
        SwitchDeviceTable = "switch_dev"
        swiptbl = "switch_ip"

        frdevtble = "frame_device"
        friptble = "frame_ip"
        frmaptble = "frame_map"

        osdevtble = "ospf_dev"
        osiptbl = "ospf_ip"

        eidevtble = "eigrp_dev"
        EigrpIpTable = "eigrp_ip"

        tbl_nat_dev = "nat_dev"
        tbl_nat_inout = "nat_inout"

    End Sub

    Private Sub clearthetable_entries()
        Dim cmdtmp As OleDbCommand
        ' Rows are deleted but the tables remain. These table names are fixed in the SQL, not
        ' taken from the table-name variables. If any delete throws, the tables after it are left
        ' as they were.
        cmdtmp = New OleDbCommand("DELETE * from device", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from vlan_info", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from mac_addr", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from port_security", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from int_device", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from int_det", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from eth_iplist", Connection)
        cmdtmp.ExecuteNonQuery()

        cmdtmp = New OleDbCommand("DELETE * from sw_riplist", Connection)
        cmdtmp.ExecuteNonQuery()
    End Sub

    Function functocheck_waninterfaces(ByVal strtmpinterfacetype As String) As String

        Dim inttmppos, inttmppos1 As Integer
        Dim strtmpwnh As String
        ' Names that do not contain "WAN Slot" are returned unchanged.
        inttmppos = InStr(strtmpinterfacetype, "WAN Slot")
        If inttmppos > 0 Then
            inttmppos1 = InStrRev(strtmpinterfacetype, "/")
            ' The slot runs from the space before the last "/". With no "/", InStrRev is given a
            ' start of 0 and throws.
            strtmpwnh = Mid(strtmpinterfacetype, InStrRev(strtmpinterfacetype, " ", inttmppos1) + 1)
            Dim strtmpwnharr() As String
            ' For "WAN Slot 0/Serial1", the text after the space is "0/Serial1", which gives slot
            ' "0" and port "Serial1". Only the first two pieces of the split are used.
            strtmpwnharr = Split(strtmpwnh, "/")
            Dim strtmpslot, strtmpportno As String
            strtmpslot = strtmpwnharr(0)
            strtmpportno = strtmpwnharr(1)

            Dim strtmpppsi, strtmpppno As String
            inttmppos1 = InStr(strtmpportno, ".")
            ' The prefix ends at the first digit; the rest, such as "1" or "1.1", is the port
            ' number.
            If inttmppos1 > 0 Then
                strtmpppsi = Left(strtmpportno, funcfirstdigitpos(strtmpportno) - 1)
                strtmpppno = Mid(strtmpportno, funcfirstdigitpos(strtmpportno))
            Else
                strtmpppsi = Left(strtmpportno, funcfirstdigitpos(strtmpportno) - 1)
                strtmpppno = Mid(strtmpportno, funcfirstdigitpos(strtmpportno))
            End If
            ' Continuing the example, if funcfirstdigitpos gives 7, the prefix "Serial" moves to
            ' the front: "Serial" & "0" & "/" & "1" = "Serial0/1".
            functocheck_waninterfaces = strtmpppsi & strtmpslot & "/" & strtmpppno
            Exit Function
        Else
            functocheck_waninterfaces = strtmpinterfacetype
        End If
    End Function
End Module
