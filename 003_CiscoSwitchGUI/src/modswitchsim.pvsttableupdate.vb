' Works out PVST+ spanning-tree port roles for one VLAN of the simulated switches and turns them
' into show-style text. Links come from temptbl, where each row holds a device id in ref, its
' int_name and the next_hop_devname/next_hop_intname on the far end. Per-VLAN bridge priorities
' and timers come from pvst_info, and port priorities from stp_portinfo.
' proctosel_desport_forpvst1 fills the scratch table temppvst with rootswitch, rootport and
' desport flags, using insert_pvsttable, InsertOrUpdateStpTableForPvst and condfor_pvst. The
' display routines read temppvst back, so they depend on that fill having run for the same VLAN.
' All queries share the module's Connection, and several use the module-level deviceused.
Imports System
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Graphics
Imports System.Drawing.RectangleF
Imports System.Drawing.Pen
Imports System.Drawing.Drawing2D
Imports System.Drawing.Font
Imports System.Drawing.SolidBrush
Imports System.Drawing.StringFormat
Imports System.Drawing.Point
Imports System.Drawing.PointF

Partial Module modswitchsim
#Region "Module for Comparison of spanning tree parameters for PVST+ protocol"
    ''' <summary>
    ''' Rebuilds temppvst for one VLAN: the root's ports become designated, a neighbour's port back
    ''' to the root becomes its root port, and neighbour-to-neighbour links are settled by priority
    ''' and MAC. Links from a neighbour to any other switch go to condfor_pvst.
    ''' </summary>
    Private Sub proctosel_desport_forpvst1(ByVal vlannum As Integer)
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim brdgid As String
        Dim tmpdevname As String = ""
        Dim tmpitr As Integer
        Dim tmpdevind As Integer
        Dim tmpfirstrootswitchname As String
        Dim tmpdevname1(0) As String
        Dim vlanname As String

        ' Every later write in this file only adds rows, so emptying the table first leaves rows
        ' for this VLAN alone; display_rootportdet depends on this because it does not filter by
        ' VLAN.
        cmd = New OleDbCommand("delete * from temppvst", Connection)
        cmd.ExecuteNonQuery()
        remove_redundant_connection()
        vlanname = functoret_vlanname(vlannum)
        tmpitr = vlannum
        ' The root is returned as text split on "#"; the name is taken only when that gives at
        ' least two parts, otherwise tmpdevname stays empty and nothing below runs.
        tmpfirstrootswitchname = functofind_rootswitchforpvst(tmpitr)
        'find the root switch for that particular vlan                            
        Dim spotvar() As String = Split(tmpfirstrootswitchname, "#")
        If UBound(spotvar) > 0 Then tmpdevname = spotvar(0)

        tmpdevind = functofnddevid(tmpdevname)
        If tmpdevname <> "" Then
            ' Writes the root's own ports as designated and returns the names of its neighbours,
            ' one entry per root link.
            tmpdevname1 = insert_pvsttable(tmpdevind, tmpdevname, tmpitr)
            'check if there is any connections from root switch of a particular type 
            'and vlan and populate the pvst table

            For j As Integer = 0 To UBound(tmpdevname1) - 1
                Dim devid As Integer = functofnddevid(tmpdevname1(j))
                Dim boolvar As Boolean = False
                cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & devid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                rd = cmd.ExecuteReader
                While rd.Read
                    boolvar = False
                    brdgid = rd.Item(1)
                    ' A link from this neighbour straight back to the root makes the neighbour's
                    ' int_name its root port.
                    If brdgid = tmpdevname Then
                        cmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & tmpitr & ")", Connection)
                        cmd.Parameters.AddWithValue("?", tmpdevname1(j))
                        cmd.Parameters.AddWithValue("?", rd.Item(0).ToString())
                        cmd.ExecuteNonQuery()
                    Else
                        ' A link to another of the root's neighbours is a shared segment between
                        ' two second-level switches; InsertOrUpdateStpTableForPvst receives both
                        ' ends as "device#interface", e.g. "SW2#Fa0/2" and "SW3#Fa0/1".
                        For k As Integer = 0 To UBound(tmpdevname1) - 1
                            Dim tmpbrdgid As String
                            Dim tmpnxthopdev As String
                            If brdgid = tmpdevname1(k) Then
                                tmpbrdgid = tmpdevname1(j) & "#" & rd.Item(0)
                                tmpnxthopdev = brdgid & "#" & rd.Item(2)
                                InsertOrUpdateStpTableForPvst(tmpbrdgid, tmpnxthopdev, tmpitr)
                                boolvar = True
                                Exit For
                            End If
                        Next
                        ' The next hop is neither the root nor one of its neighbours, so it is
                        ' handled as a switch further away.
                        If boolvar = False Then
                            condfor_pvst(brdgid, tmpdevname1, tmpdevname1(j), tmpitr)
                        End If
                    End If
                End While
                rd.Close()
            Next
        End If 'Of If tmpdevname <> "" Then

    End Sub

    ''' <summary>
    ''' Handles a switch (tmpnxthopdev) reached through neighbour tmpdevname1 but not linked to the
    ''' root. It marks the neighbour's facing port as designated and gathers priority and MAC for
    ''' each root neighbour the far switch links to. When the lowest of those priorities is 0 or
    ''' 32768, it passes the smallest MAC on to pick the far switch's root port.
    ''' </summary>
    Private Sub condfor_pvst(ByVal tmpnxthopdev As String, ByVal tmpdevname() As String, ByVal tmpdevname1 As String, _
                           ByVal spvlannum As Integer)
        Dim smallpriority As Long
        Dim nxthopdevid As Integer
        Dim smallmacaddress As String
        Dim cmd2, cmd As OleDbCommand
        Dim rd, rd2 As OleDbDataReader
        Dim dynpriority(0) As Long
        Dim dynmacadd(0) As String
        nxthopdevid = functofnddevid(tmpnxthopdev)
        'get all the connection details from that switch
        cmd2 = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & nxthopdevid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
        rd = cmd2.ExecuteReader
        While rd.Read
            'check if the root switch is equal to the connected device            
            For l As Integer = 0 To UBound(tmpdevname) - 1 'find the other dev priority if it is not equal
                ' Only links to the root's neighbours that have a pvst_info row for this VLAN add
                ' to the priority and MAC lists.
                If rd.Item(1) = tmpdevname(l) Then
                    'if it is equal check in pvst_info table if that vlannumber is active if it is
                    'find its bridge priority and check with the smallest
                    cmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                    cmd.Parameters.AddWithValue("?", rd.Item(1).ToString())
                    rd2 = cmd.ExecuteReader
                    If rd2.HasRows Then
                        rd2.Read()
                        ' Each write is followed by growing the array by one, so dynpriority(m)
                        ' and dynmacadd(m) describe the same switch and the last slot stays
                        ' unfilled.
                        dynpriority(UBound(dynpriority)) = func_tofindpriority(rd.Item(1), spvlannum)
                        ReDim Preserve dynpriority(0 To UBound(dynpriority) + 1)
                        dynmacadd(UBound(dynmacadd)) = functofndmacadd(rd.Item(1))
                        ReDim Preserve dynmacadd(0 To UBound(dynmacadd) + 1)
                        rd2.Close()
                        Exit For
                    End If
                    rd2.Close()
                End If
            Next
            'make the root switch desport to true
            If rd.Item(1) = tmpdevname1 Then ' Root Switch
                cmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & spvlannum & ")", Connection)
                cmd.Parameters.AddWithValue("?", rd.Item(1).ToString())
                cmd.Parameters.AddWithValue("?", rd.Item(2).ToString())
                cmd.ExecuteNonQuery()
            End If
        End While
        rd.Close()
        ' If no neighbour qualified, element 0 keeps its default of 0 and the priority check below
        ' still passes.
        smallpriority = dynpriority(0)
        'find the one with the smallpriority
        For m As Integer = 0 To UBound(dynpriority) - 1
            If dynpriority(m) < smallpriority Then
                smallpriority = dynpriority(m)
            End If
        Next
        ' The MAC tie-break runs only when the lowest priority is 0 or 32768; for any other value
        ' no root-port row is written for the far switch here.
        If smallpriority = 0 Or smallpriority = 32768 Then
            'if the roots smallpriority is zero then check the smallmacaddress
            smallpriority = 32768
            smallmacaddress = dynmacadd(0)
            For m As Integer = 0 To UBound(dynmacadd) - 1
                ' MACs are compared as strings, so the winner is the first in character order.
                If dynmacadd(m) < smallmacaddress Then
                    smallmacaddress = dynmacadd(m)
                End If
            Next
            insertupdate_pvsttablefor_priorityzero(tmpdevname1, tmpnxthopdev, spvlannum, smallmacaddress, nxthopdevid)
        End If
    End Sub

    ''' <summary>
    ''' Makes the far switch's port toward tmpdevname1 its root port, but only when tmpdevname1 owns
    ''' the MAC passed in. tmpdevind is the far switch's id as passed by condfor_pvst.
    ''' </summary>
    Private Sub insertupdate_pvsttablefor_priorityzero(ByVal tmpdevname1 As String, ByVal tmpnxthopdev As String, ByVal spvlannum As Integer, _
                                                    ByVal smallmacaddress As String, ByVal tmpdevind As Integer)
        Dim cmd3 As OleDbCommand
        Dim rd3, rd4 As OleDbDataReader

        cmd3 = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
        cmd3.Parameters.AddWithValue("?", If(smallmacaddress, ""))
        rd3 = cmd3.ExecuteReader
        If rd3.HasRows Then
            'if rd3.HasRows is true then really it is zero with a few devices 
            'to decide the root switch compare the mac address
            rd3.Read()
            ' If the lowest MAC belongs to a different neighbour, nothing is written for this
            ' call.
            If rd3.Item(0) = tmpdevname1 Then 'it is the root switch
                'find the port connectd to the other device
                cmd3 = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, Connection)
                cmd3.Parameters.AddWithValue("?", If(tmpdevname1, ""))
                rd4 = cmd3.ExecuteReader
                If rd4.HasRows Then
                    rd4.Read()
                    'insert into the pvst table
                    cmd3 = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", Connection)
                    cmd3.Parameters.AddWithValue("?", If(tmpnxthopdev, ""))
                    cmd3.Parameters.AddWithValue("?", rd4.Item(0).ToString())
                    cmd3.ExecuteNonQuery()
                End If
                rd4.Close()
            End If
        End If
        rd3.Close()

    End Sub

    ''' <summary>
    ''' Settles which end of a link between two non-root switches is designated for the VLAN. s1 and
    ''' s2 are "device#interface" and must each contain "#". The side with the lower bridge priority
    ''' wins, and on equal priority the lower MAC string wins.
    ''' </summary>
    Private Sub InsertOrUpdateStpTableForPvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)
        Dim firstpriority, secondpriority As Long
        Dim firstdevname, firstdevport As String
        Dim seconddevport, seconddevname As String
        Dim firstmacaddress, secondmacaddress As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        Dim s11() As String = Split(s1, "#")
        Dim s12() As String = Split(s2, "#")
        firstdevname = s11(0)
        firstdevport = s11(1)
        seconddevname = s12(0)
        seconddevport = s12(1)
        cmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        cmd.Parameters.AddWithValue("?", firstdevname)
        rd = cmd.ExecuteReader
        ' With no pvst_info row for the device, firstpriority stays 0 and that side beats any
        ' configured priority.
        If rd.HasRows Then
            rd.Read()
            firstpriority = CLng(rd.Item(0))
        End If
        rd.Close()

        cmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        cmd.Parameters.AddWithValue("?", seconddevname)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            secondpriority = rd.Item(0)
        End If
        rd.Close()

        ' E.g. priorities 4096 and 32768: the first device's port is written as designated and the
        ' second end gets no row.
        If firstpriority < secondpriority Then
            ' Deleting before inserting keeps one row per port. A link read from both ends arrives
            ' with s1 and s2 swapped but picks the same winner, so the second call replaces the
            ' first row instead of duplicating it.
            cmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", firstdevname)
            cmd.Parameters.AddWithValue("?", firstdevport)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            cmd.Parameters.AddWithValue("?", firstdevname)
            cmd.Parameters.AddWithValue("?", firstdevport)
            cmd.ExecuteNonQuery()
        ElseIf secondpriority < firstpriority Then
            cmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", seconddevname)
            cmd.Parameters.AddWithValue("?", seconddevport)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            cmd.Parameters.AddWithValue("?", seconddevname)
            cmd.Parameters.AddWithValue("?", seconddevport)
            cmd.ExecuteNonQuery()
        ElseIf firstpriority = secondpriority Then
            firstmacaddress = functofndmacadd(firstdevname)
            secondmacaddress = functofndmacadd(seconddevname)
            If firstmacaddress < secondmacaddress Then
                'secondpath is not desigmated path so make the firstdevname interface the designated                            
                cmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum = " & vlannum, Connection)
                cmd.Parameters.AddWithValue("?", firstdevname)
                cmd.Parameters.AddWithValue("?", firstdevport)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                cmd.Parameters.AddWithValue("?", firstdevname)
                cmd.Parameters.AddWithValue("?", firstdevport)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
                cmd.Parameters.AddWithValue("?", seconddevname)
                cmd.Parameters.AddWithValue("?", seconddevport)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                cmd.Parameters.AddWithValue("?", seconddevname)
                cmd.Parameters.AddWithValue("?", seconddevport)
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes every non-'UA' link of the root switch to temppvst as a root-switch designated port
    ''' and returns the neighbour names. A root with three links gives an array of four elements
    ''' with UBound 3, the last one unfilled.
    ''' </summary>
    Private Function insert_pvsttable(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, _
                                      ByVal spvlannum As Integer) As String()
        Dim tmpdevname1(0) As String
        Dim rtcmd As OleDbCommand
        Dim rtrd As OleDbDataReader
        rtcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", Connection)
        rtrd = rtcmd.ExecuteReader
        While rtrd.Read 'and showing the port connected to other one as desport 
            tmpdevname1(UBound(tmpdevname1)) = rtrd.Item(1)
            ' True is concatenated into the SQL as the literal text True, while names and ports go
            ' in as positional "?" parameters in order.
            rtcmd = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & spvlannum & ")", Connection)
            rtcmd.Parameters.AddWithValue("?", If(brdgdevname, ""))
            rtcmd.Parameters.AddWithValue("?", rtrd.Item(0).ToString())
            rtcmd.ExecuteNonQuery()
            ReDim Preserve tmpdevname1(0 To UBound(tmpdevname1) + 1)
        End While
        rtrd.Close()
        Return tmpdevname1
    End Function

    ''' <summary>
    ''' Returns the VLAN name stored for deviceused in pvst_info, or an empty string when no row
    ''' matches.
    ''' </summary>
    Private Function functoret_vlanname(ByVal vlannum As Integer) As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim vlanname = ""
        cmd = New OleDbCommand("select vlan_name from pvst_info where vlan_num=" & vlannum & " and devname=?", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            vlanname = rd.Item(0)
        End If
        rd.Close()
        Return vlanname
    End Function

    ''' <summary>
    ''' Reports whether VLAN vnum is configured on deviceused.
    ''' </summary>
    Private Function fnd_vlanexists(ByVal vnum As Integer) As Boolean
        Dim exists As Boolean
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim ref_dev As Integer = 0
        'vlannumber is 1 so vlan is set on the all the ports so assuming all
        cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ref_dev = CInt(rd.Item(0))
        Else
            rd.Close()
            cmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows = True Then
                rd.Read()
                ref_dev = rd.Item(0)
            End If
            rd.Close()
        End If
        rd.Close()
        ' VLAN 1 counts as present without any query; other VLANs need a vlan_info row for this
        ' device.
        If vnum = 1 Then
            exists = True
        Else
            cmd = New OleDbCommand("select * from vlan_info where vlan_num=" & vnum & " and ref_dev=" & ref_dev, Connection)
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                exists = True 'corresponding vlanid is exists so .....
            Else
                exists = False
            End If ' of rd.HasRows
            rd.Close()
        End If 'for checking vnum=1
        Return exists
    End Function

    ''' <summary>
    ''' Returns the root switch and its timers for the VLAN as "name#hello#forward#maxage#priority",
    ''' e.g. "SW1#2#15#20#32768". display_spanningtree_pvstinfo_fordeviceused splits this format
    ''' back apart.
    ''' </summary>
    Private Function fetch_pvstinfo_forrootswitch(ByVal vlannum As Integer) As String
        Dim rtswitchnam As String = ""
        Dim hellotime, forwardtime, maxage As Integer
        Dim rtswitchpriority As Long
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd2 As OleDbDataReader
        ' Uses the first temppvst row flagged as root; every root row is written with the same
        ' device name by insert_pvsttable.
        cmd = New OleDbCommand("select devname from temppvst where rootswitch=Yes and vlannum=" & vlannum, Connection)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            rtswitchnam = rd.Item(0)
            cmd = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", rtswitchnam)
            rd2 = cmd.ExecuteReader
            If rd2.HasRows Then
                rd2.Read()
                hellotime = CInt(rd2.Item(0))
                forwardtime = CInt(rd2.Item(1))
                maxage = CInt(rd2.Item(2))
                ' Stored zeros are replaced field by field with 2, 15 and 20 seconds. The priority
                ' is still read as stored, while a missing pvst_info row sets 32768 as well.
                If hellotime = 0 Then hellotime = 2
                If forwardtime = 0 Then forwardtime = 15
                If maxage = 0 Then maxage = 20
                rtswitchpriority = CLng(rd2.Item(3))
            Else
                hellotime = 2
                maxage = 20
                forwardtime = 15
                rtswitchpriority = 32768
            End If 'of rd2.HasRows 
            rd2.Close()
        End If 'of rd.HasRows
        rd.Close()
        ' When temppvst has no root row, the name is empty and all four numbers are 0.
        Return rtswitchnam & "#" & hellotime & "#" & forwardtime & "#" & maxage & "#" & rtswitchpriority
    End Function

    ''' <summary>
    ''' Builds the root switch's show-style block into buffer1: a header with the root's priority,
    ''' MAC and timers, then one line per root interface. Each line shows Desg FWD when the
    ''' neighbour runs PVST on the VLAN and Altn BLK when it does not.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_fordeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, _
                                                            ByVal rtswintname() As String, ByVal rtmacaddr As String)
        Dim tmpintname, tmpstring As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1, rd2 As OleDbDataReader
        Dim intpriorty As Long
        Dim l As Integer
        ' strpvstinfo must have the five "#" fields produced by fetch_pvstinfo_forrootswitch, or
        ' the indexing and conversions below fail.
        Dim allinforet() As String = Split(strpvstinfo, "#")
        Dim rtrname As String = allinforet(0)
        Dim hellotime As Integer = CInt(allinforet(1))
        Dim forwardtime As Integer = CInt(allinforet(2))
        Dim maxage As Integer = CInt(allinforet(3))
        Dim rtrpriority As Long = CLng(allinforet(4))
        Dim rid As Integer = functofnddevid(rtrname)
        ' The VLAN number is zero-padded to four digits, so 10 prints as VLAN0010; cost 19 is
        ' written as fixed text.
        tmpstring = "VLAN" & vlannum.ToString("0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & rtrpriority _
        & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & hellotime _
        & " sec Max Age " & maxage & " sec Forward Delay " & forwardtime & " sec"
        tmpstring = tmpstring & vbCrLf & "Interface        Role    Sts   Cost  Prio.Nbr  Type"

        ' The last element of rtswintname is skipped, matching the arrays in this file that end
        ' with an unfilled slot.
        For i As Integer = 0 To UBound(rtswintname) - 1
            tmpintname = rtswintname(i)
            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(rtrname, ""))
            cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                intpriorty = rd.Item(0)
            Else 'For Priority
                ' A port without an stp_portinfo row is shown with priority 128.
                intpriorty = 128
            End If 'of rd.hasrows - Priority
            rd.Close()

            l = CInt(CStr(intpriorty))
            ' l is the width of the priority text, used to pad it to ten characters: 128 gives l =
            ' 3 and Space(7) before "P2p".
            l = Len(CStr(intpriorty))

            cmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & rid, Connection)
            cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                Dim nxthopdevname As String = rd1.Item(0)

                ' A neighbour with a pvst_info row for this VLAN makes the port Desg FWD; an
                ' interface with no temptbl row produces no line at all.
                cmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                cmd.Parameters.AddWithValue("?", nxthopdevname)
                rd2 = cmd.ExecuteReader
                If rd2.HasRows Then
                    rd2.Read()
                    tmpstring = tmpstring & vbCrLf & tmpintname & Space(2) & "Desg    FWD   19    " & intpriorty & Space(10 - l) & "P2p"
                Else
                    tmpstring = tmpstring & vbCrLf & tmpintname & Space(2) & "Altn    BLK   19    " & intpriorty & Space(10 - l) & "P2p"
                End If 'of rd2.hasrows for nxthopdevname
                rd2.Close()
            End If 'of rd1.hasrows
            rd1.Close()
        Next
        ' The result goes to the module-level buffer1 rather than a return value.
        buffer1 = tmpstring & vbCrLf

    End Sub

    ''' <summary>
    ''' Returns one line per root port of deviceused in temppvst. RP FWD is used when the neighbour
    ''' on that port has a pvst_info row for the VLAN, otherwise Altn BLK. tmpdevind must be
    ''' deviceused's id, since it is used as ref in temptbl.
    ''' </summary>
    Private Function display_rootportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim tmpstring1 As String = ""
        Dim prtprior As Long
        Dim k As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1, rd2 As OleDbDataReader
        ' No VLAN filter is applied here; the table holds a single VLAN because
        ' proctosel_desport_forpvst1 empties it before filling.
        cmd = New OleDbCommand("select ports from temppvst where devname=? and rootport=Yes", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        While rd.Read
            Dim rportname As String = rd.Item(0)

            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", rportname)
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()

                prtprior = rd1.Item(0)
            Else 'For Priority
                prtprior = 128
            End If 'of rd.hasrows - Priority
            rd1.Close()
            k = CInt(CStr(prtprior))
            ' k is the width of the priority text and pads it to ten characters, as in the root
            ' display.
            k = Len(CStr(prtprior))

            cmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, Connection)
            cmd.Parameters.AddWithValue("?", rportname)
            rd2 = cmd.ExecuteReader
            If rd2.HasRows Then
                rd2.Read()
                Dim nxthopdevname As String = rd2.Item(0)
                rd2.Close()

                cmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                cmd.Parameters.AddWithValue("?", nxthopdevname)
                rd2 = cmd.ExecuteReader
                If rd2.HasRows Then
                    rd2.Read()
                    tmpstring1 = tmpstring1 & rportname & Space(2) & "RP      FWD   19    " & prtprior & Space(10 - k) & "P2p" & vbCrLf
                Else
                    tmpstring1 = tmpstring1 & rportname & Space(2) & "Altn    BLK   19    " & prtprior & Space(10 - k) & "P2p" & vbCrLf
                End If
            End If 'For If rd2.HasRows    
            ' This close covers both the reader left open after a neighbour lookup and the one
            ' opened when no temptbl row matched.
            rd2.Close()
        End While
        rd.Close()
        Return tmpstring1
    End Function

    ''' <summary>
    ''' Lists the ports of deviceused that have no temppvst row for the VLAN, i.e. ones not already
    ''' reported as root or designated ports. Each is shown as NDP BLK when its neighbour runs PVST
    ''' on the VLAN and Altn BLK otherwise.
    ''' </summary>
    Private Function display_otherdesportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim sportname As String = ""
        Dim sport() As String
        Dim q As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1, rd2 As OleDbDataReader
        Dim prtprior As Long
        ReDim sport(0)
        ' Collects every interface of the device in name order, without the 'UA' exclusion used
        ' elsewhere; the array ends with an unfilled slot.
        cmd = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", Connection)
        rd = cmd.ExecuteReader
        While rd.Read
            sport(UBound(sport)) = rd.Item(0)
            ReDim Preserve sport(0 To UBound(sport) + 1)
        End While
        rd.Close()

        For p As Integer = 0 To UBound(sport) - 1
            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(sport(p), ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()

                prtprior = rd.Item(0)
            Else 'For Priority
                ' A missing stp_portinfo row gives the default priority 128.
                prtprior = 128
            End If 'of rd.hasrows
            rd.Close()
            q = CInt(CStr(prtprior))
            q = Len(CStr(prtprior))

            cmd = New OleDbCommand("select ports from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(sport(p), ""))
            rd = cmd.ExecuteReader
            ' A port that already has a temppvst row for this VLAN is skipped here.
            If rd.HasRows Then
            Else 'Except the port which is associated with the rootswitch
                rd.Read()
                cmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, Connection)
                cmd.Parameters.AddWithValue("?", If(sport(p), ""))
                rd1 = cmd.ExecuteReader
                ' An interface with no temptbl row for this device adds no line.
                If rd1.HasRows Then
                    rd1.Read()
                    Dim nxthopdevname As String = rd1.Item(0)

                    cmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                    cmd.Parameters.AddWithValue("?", nxthopdevname)
                    rd2 = cmd.ExecuteReader
                    If rd2.HasRows Then
                        rd2.Read()
                        sportname = sportname & sport(p) & Space(2) & "NDP     BLK   19    " & prtprior & Space(10 - q) & "P2p" & vbCrLf
                    Else
                        sportname = sportname & sport(p) & Space(2) & "Altn    BLK   19    " & prtprior & Space(10 - q) & "P2p" & vbCrLf
                    End If 'For rd2.HasRows
                    rd2.Close()
                End If 'For rd1.HasRows
                rd1.Close()
            End If
            rd.Close()
        Next
        Return sportname
    End Function
#End Region

End Module
