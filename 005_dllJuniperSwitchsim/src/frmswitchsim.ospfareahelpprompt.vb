' Keeps the simulator's OSPF working tables and builds the "?" help text for its command line, all
' through the shared OleDb connection con. The three insert routines each look up the current
' device's dev_num in dev_names by system_device, then add rows that chain by number: area_temp
' rows carry area_index, ospf_interfaces_temp rows point at an area_index through ref, and
' ospf_neighbors_temp rows point at an interface row's ospf_index through ref. New keys are the
' table-wide maximum plus one, and each of those inserts sets config_modified. CreateVirtualLink
' pairs two devices through the shared gstrVLinkPair array and sets con_to_backbone flags in
' area_temp. The help routines fill cmd_status from commands1 and configmode_cmds1 according to
' mode, and help_CmdComplete sends configuration-mode input to Help_Conf_FirstLevel.
Imports System
Imports System.Data.OleDb
Imports System.Array
Imports VB = Microsoft.VisualBasic
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds an area_temp row for area intAreaId on the current device, or does nothing if that
    ''' device already has the area.
    ''' </summary>
    Public Sub insert_area_number(ByVal intAreaId As Integer)
        Dim intIndex As Integer
        Dim intDevNumTemp As Integer

        ' Only the first matching row is read, and Read's result is not checked, so system_device
        ' is expected to name an existing dev_names row.
        Dim cmdGetDevNum As New OleDb.OleDbCommand("select dev_names.dev_num" _
        & " from dev_names" _
        & " where dev_names.dev_name like ? ", con)
        cmdGetDevNum.Parameters.AddWithValue("@dev", system_device)
        Dim objReaderCmd As OleDbDataReader
        objReaderCmd = cmdGetDevNum.ExecuteReader()
        objReaderCmd.Read()
        intDevNumTemp = objReaderCmd.Item(0)
        objReaderCmd.Close()

        ' Area numbers are kept per device: the same area on another device gets its own row, but
        ' a second call for the same device and area leaves a single row.
        Dim cmdGetAreaId As New OleDb.OleDbCommand("select * from area_temp" _
        & " where area_num = " & intAreaId & " and dev_num  = " & intDevNumTemp, con)
        objReaderCmd = cmdGetAreaId.ExecuteReader()
        If objReaderCmd.HasRows = True Then

            objReaderCmd.Close()
            Exit Sub
        End If
        objReaderCmd.Close()
        ' MAX always returns one row; it is NULL on an empty table, which becomes 0. An empty
        ' table gives area_index 1, and a largest index of 7 gives 8.
        Dim cmdGetAreaIndex As New OleDb.OleDbCommand("select max(area_index)" _
        & " from area_temp", con)
        objReaderCmd = cmdGetAreaIndex.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intIndex = IIf(IsDBNull(objReaderCmd.Item(0)), 0, objReaderCmd.Item(0))
        End If
        objReaderCmd.Close()
        intIndex = intIndex + 1
        Dim cmdInsertAreaNum As New OleDb.OleDbCommand("INSERT INTO area_temp (area_index,area_num,dev_num) VALUES" _
        & " (" & intIndex & ", " & intAreaId & "," & intDevNumTemp & ")", con)
        cmdInsertAreaNum.ExecuteNonQuery()

        config_modified = True

    End Sub
    ''' <summary>
    ''' Puts interface strIFace into area intAreaId on the current device, taking it out of any area
    ''' it was in before. Then it marks the interface as OSPF-routed and recomputes con_to_backbone
    ''' for the device's areas.
    ''' </summary>
    Public Sub insert_ospf_interfaces(ByVal intAreaId As Integer, ByVal strIFace As String)
        Dim intDevNumTemp As Integer
        Dim intOspfIfIndex As Integer
        Dim intOspfIfRef As Integer
        Dim intOspfIfNum As Integer

        Dim cmdGetDevNum As New OleDb.OleDbCommand("select dev_names.dev_num" _
        & " from dev_names" _
        & " where dev_names.dev_name like ? ", con)
        cmdGetDevNum.Parameters.AddWithValue("@dev", system_device)
        Dim objReaderCmd As OleDbDataReader
        objReaderCmd = cmdGetDevNum.ExecuteReader()
        objReaderCmd.Read()
        intDevNumTemp = objReaderCmd.Item(0)
        objReaderCmd.Close()

        ' If the device has no row for this area yet, intOspfIfRef stays 0, so insert_area_number
        ' is expected to have run for the area first.
        Dim cmdGetAreaIndex As New OleDb.OleDbCommand("select area_index from area_temp" _
        & " where area_num = " & intAreaId & " and dev_num  = " & intDevNumTemp, con)
        objReaderCmd = cmdGetAreaIndex.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intOspfIfRef = objReaderCmd.Item(0)
        End If
        objReaderCmd.Close()

        ' The interface is already in this area, so nothing is changed and config_modified is left
        ' alone.
        Dim cmdGetOspfIfNum As New OleDb.OleDbCommand("select * from ospf_interfaces_temp" _
        & " where interface_name = ? and ref  = " & intOspfIfRef, con)
        cmdGetOspfIfNum.Parameters.AddWithValue("@iface", strIFace)
        objReaderCmd = cmdGetOspfIfNum.ExecuteReader()
        If objReaderCmd.HasRows = True Then

            objReaderCmd.Close()
            Exit Sub
        End If
        objReaderCmd.Close()

        ' Finds the interface's current row in any area of this device. Column 1 is that row's
        ' ref, the area_index it belonged to, kept in intOspfIfIndex; only the first row read is
        ' deleted, by its ospf_index in column 0.
        Dim cmdGetOspfIfRef As New OleDb.OleDbCommand("SELECT ospf_interfaces_temp.ospf_index ,ospf_interfaces_temp.ref" _
                                     & " FROM area_temp INNER JOIN ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref" _
                                     & " where ospf_interfaces_temp.interface_name = ? and area_temp.dev_num = " & intDevNumTemp, con)
        cmdGetOspfIfRef.Parameters.AddWithValue("@iface", strIFace)
        objReaderCmd = cmdGetOspfIfRef.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intOspfIfIndex = objReaderCmd.Item(1)
            Dim cmdDeleteAreaIndex As New OleDb.OleDbCommand("DELETE * from ospf_interfaces_temp" _
            & " where ospf_index = " & objReaderCmd.Item(0), con)
            cmdDeleteAreaIndex.ExecuteNonQuery()
        End If
        objReaderCmd.Close()

        ' Drops the old area once no interface points at it. For example, moving an interface out
        ' of the area with area_index 3 deletes its row with ref 3, and if no other row has ref 3,
        ' area_temp row 3 goes too.
        Dim cmdOspfIfRef As New OleDb.OleDbCommand("SELECT * FROM ospf_interfaces_temp" _
                            & " where ref =  " & intOspfIfIndex, con)
        objReaderCmd = cmdOspfIfRef.ExecuteReader()
        If objReaderCmd.HasRows = False Then
            Dim cmdDeleteOspfIfIndex As New OleDb.OleDbCommand("DELETE * from area_temp" _
            & " where area_index = " & intOspfIfIndex, con)
            cmdDeleteOspfIfIndex.ExecuteNonQuery()
        End If
        objReaderCmd.Close()

        ' New ospf_index is the table maximum plus one, or 1 when the table is empty.
        Dim cmdGetOspfIfIndex As New OleDb.OleDbCommand("select max(ospf_index)" _
            & " from ospf_interfaces_temp", con)
        objReaderCmd = cmdGetOspfIfIndex.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intOspfIfNum = IIf(IsDBNull(objReaderCmd.Item(0)), 0, objReaderCmd.Item(0))
        End If
        objReaderCmd.Close()
        intOspfIfNum = intOspfIfNum + 1

        Dim cmdInsertOspfIfNum As New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_temp (ospf_index,interface_name,ref) VALUES" _
        & " (" & intOspfIfNum & ", ?," & intOspfIfRef & ")", con)
        cmdInsertOspfIfNum.Parameters.AddWithValue("@iface", strIFace)
        cmdInsertOspfIfNum.ExecuteNonQuery()

        ' Sets interface_protocol to 'o' for this interface on this device only.
        Dim cmdSetOspfRouting As New OleDb.OleDbCommand("UPDATE interface_details_temp" _
            & " SET interface_protocol = 'o' where interface_name = ?" _
            & " and dev_num = " & intDevNumTemp, con)
        cmdSetOspfRouting.Parameters.AddWithValue("@iface", strIFace)
        cmdSetOspfRouting.ExecuteNonQuery()

        ' A device that has an area 0 row gets con_to_backbone = true on all its areas; otherwise
        ' every area of the device is set to false.
        Dim cmdIsAreaPresent As New OleDb.OleDbCommand("select area_index" _
                                        & " from area_temp where dev_num = " & intDevNumTemp _
                                        & " and area_num = 0  ", con)
        objReaderCmd = cmdIsAreaPresent.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Close()

            Dim cmdSelectAreaBack As New OleDb.OleDbCommand("select area_num" _
                                      & " from area_temp where dev_num = " & intDevNumTemp _
                                      & " ", con)
            objReaderCmd = cmdSelectAreaBack.ExecuteReader()

            Do While objReaderCmd.Read()
                ' This update matches on area_num alone, so rows with the same area number on
                ' other devices are also set to true.
                Dim cmdUpdateAreaBack As New OleDb.OleDbCommand("UPDATE area_temp" _
                    & " SET con_to_backbone = true" _
                    & " where area_num = " & objReaderCmd.Item(0), con)
                cmdUpdateAreaBack.ExecuteNonQuery()
            Loop
            objReaderCmd.Close()

        Else
            objReaderCmd.Close()

            Dim cmdSelectAreaBack As New OleDb.OleDbCommand("select area_num" _
                          & " from area_temp where dev_num = " & intDevNumTemp, con)
            objReaderCmd = cmdSelectAreaBack.ExecuteReader()

            Do While objReaderCmd.Read()
                Dim cmdUpdateActiveAreaBack As New OleDb.OleDbCommand("UPDATE area_temp" _
                        & " SET con_to_backbone = false" _
                        & " where area_num = " & objReaderCmd.Item(0) & " and dev_num = " & intDevNumTemp, con)
                cmdUpdateActiveAreaBack.ExecuteNonQuery()
            Loop
            objReaderCmd.Close()

            ' Sets false on every area_temp row of the device, whatever its area number.
            Dim cmdDeActivateAreaBack As New OleDb.OleDbCommand("UPDATE area_temp" _
                            & " SET con_to_backbone = false" _
                            & " where dev_num = " & intDevNumTemp, con)
            cmdDeActivateAreaBack.ExecuteNonQuery()


        End If
        objReaderCmd.Close()

        config_modified = True

    End Sub
    ''' <summary>
    ''' Adds neighbor strNeighbor under interface strIFace in area intAreaId on the current device,
    ''' skipping a neighbor that is already recorded there.
    ''' </summary>
    Public Sub insert_ospf_neighbors(ByVal intAreaId As Integer, ByVal strIFace As String, ByVal strNeighbor As String)
        Dim objReaderCmd As OleDbDataReader
        Dim intDevNumTemp As Integer
        Dim intOspfIfNum As Integer
        Dim intAreaIndexTemp As Integer

        Dim cmdGetDevNum As New OleDb.OleDbCommand("select dev_names.dev_num" _
        & " from dev_names" _
        & " where dev_names.dev_name like ? ", con)
        cmdGetDevNum.Parameters.AddWithValue("@dev", system_device)
        objReaderCmd = cmdGetDevNum.ExecuteReader()
        objReaderCmd.Read()
        intDevNumTemp = objReaderCmd.Item(0)
        objReaderCmd.Close()

        ' intAreaIndexTemp receives the interface row's ospf_index, not an area_index, because
        ' neighbor rows refer to interface rows. If the interface is not in that area, it stays 0.
        Dim cmdGetOspfIfNum As New OleDb.OleDbCommand("SELECT ospf_interfaces_temp.ospf_index" _
            & " FROM area_temp INNER JOIN ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref" _
            & " where area_temp.area_num = " & intAreaId & " and area_temp.dev_num  = " & intDevNumTemp _
            & " and ospf_interfaces_temp.interface_name = ? ", con)
        cmdGetOspfIfNum.Parameters.AddWithValue("@iface", strIFace)
        objReaderCmd = cmdGetOspfIfNum.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intAreaIndexTemp = objReaderCmd.Item(0)
        End If
        objReaderCmd.Close()

        ' A duplicate is the same neighbor text under the same interface row; the same neighbor
        ' under another interface is added again.
        Dim cmdGetOspfIfIndex As New OleDb.OleDbCommand("select * from ospf_neighbors_temp" _
        & " where neighbor = ? and ref  = " & intAreaIndexTemp, con)
        cmdGetOspfIfIndex.Parameters.AddWithValue("@neighbor", strNeighbor)
        objReaderCmd = cmdGetOspfIfIndex.ExecuteReader()
        If objReaderCmd.HasRows = True Then

            objReaderCmd.Close()
            Exit Sub
        End If
        objReaderCmd.Close()

        ' Same max-plus-one numbering as the other tables, counted over ospf_neighbors_temp alone.
        Dim cmdGetOspfIfNeighbor As New OleDb.OleDbCommand("select max(ospf_index) from ospf_neighbors_temp", con)
        objReaderCmd = cmdGetOspfIfNeighbor.ExecuteReader()
        If objReaderCmd.HasRows = True Then
            objReaderCmd.Read()
            intOspfIfNum = IIf(IsDBNull(objReaderCmd.Item(0)), 0, objReaderCmd.Item(0))
        End If
        objReaderCmd.Close()

        intOspfIfNum = intOspfIfNum + 1
        Dim cmdInsertOspfIfNum As New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_temp (ospf_index,neighbor,ref) VALUES" _
        & " (" & intOspfIfNum & ", ?," & intAreaIndexTemp & ")", con)
        cmdInsertOspfIfNum.Parameters.AddWithValue("@neighbor", strNeighbor)
        cmdInsertOspfIfNum.ExecuteNonQuery()
        config_modified = True

    End Sub
    ''' <summary>
    ''' Sets area_type to strAreaType for area intAreaId on the current device. It returns an error
    ''' message only for area 0; on success it reaches End Function with no Return, so callers
    ''' receive Nothing.
    ''' </summary>
    Private Function CreateStubArea(ByVal intAreaId As Integer, ByVal strAreaType As String) As String
        Dim strError As String
        Dim intDevNumTemp As Integer

        If intAreaId = 0 Then
            strError = "Backbone area(Area 0) cannot be set as stub type"
            Return strError
        End If

        Dim cmdGetDevNum As New OleDb.OleDbCommand("select dev_num" _
            & " from dev_names" _
            & " where dev_name like ? ", con)
        cmdGetDevNum.Parameters.AddWithValue("@dev", system_device)

        Dim objreadercmd As OleDbDataReader
        objreadercmd = cmdGetDevNum.ExecuteReader()

        ' If system_device has no row, intDevNumTemp stays 0 and the update below is unlikely to
        ' match any row.
        If objreadercmd.HasRows = True Then
            objreadercmd.Read()
            intDevNumTemp = objreadercmd.Item(0)
        End If
        objreadercmd.Close()

        ' Updates no rows when the device does not have this area.
        Dim cmdUpdateTransitState As New OleDb.OleDbCommand("UPDATE area_temp" _
            & " SET area_type  = ? where area_num = " & intAreaId _
            & " and dev_num = " & intDevNumTemp, con)
        cmdUpdateTransitState.Parameters.AddWithValue("@type", strAreaType)

        cmdUpdateTransitState.ExecuteNonQuery()

    End Function
    ''' <summary>
    ''' Sets up a virtual link from this device through area intAreaId to the device that owns IP
    ''' strDevId. The link needs a call on each of the two devices. The first call stores "local
    ''' &amp; remote" in gstrVLinkPair. The matching call on the other device finds that entry, sets
    ''' con_to_backbone on the transit device's areas, and removes the entry.
    ''' </summary>
    Public Function CreateVirtualLink(ByVal intAreaId As Integer, ByVal strDevId As String) As String
        Dim strError As String
        Dim i As Integer, j As Integer, m As Integer
        Dim strArea As String
        Dim strBackbone As String
        strArea = ""
        strBackbone = ""

        ' strArea receives a device name, the owner of the interface with IP strDevId, and stays
        ' "" when no interface has that IP.
        Dim cmdGetDevNum As New OleDb.OleDbCommand("SELECT dev_names.dev_name" _
            & " FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num" _
            & " where interface_details_temp.interface_ip = ? ", con)
        cmdGetDevNum.Parameters.AddWithValue("@ip", strDevId)
        Dim m_objreadercmd As OleDbDataReader
        m_objreadercmd = cmdGetDevNum.ExecuteReader()
        If m_objreadercmd.HasRows = True Then
            m_objreadercmd.Read()
            strArea = m_objreadercmd.Item(0)
        End If
        m_objreadercmd.Close()


        Dim blnIsInter As Boolean = True
        Dim strTransit As String


        ' Checks this area number on every device, so one row of type "T" or "S" anywhere rejects
        ' the link.
        Dim cmdTransitState As New OleDb.OleDbCommand("SELECT area_type" _
            & " FROM area_temp where area_num = " & intAreaId & " ", con)
        m_objreadercmd = cmdTransitState.ExecuteReader()
        Do While m_objreadercmd.Read()
            If m_objreadercmd.Item(0) = "T" Or m_objreadercmd.Item(0) = "S" Then
                blnIsInter = False
                strError = "Stub areas cannot act as transit areas"
                m_objreadercmd.Close()
                ' Leaves the loop and skips all further steps, returning the stub-area message.
                GoTo skip_ISIT

            End If
        Loop

        m_objreadercmd.Close()

        If blnIsInter = True Then
            blnIsInter = False
            ' The local device must itself have the area; this uses exact equality on dev_name,
            ' unlike the LIKE lookups elsewhere. Without the area, nothing more happens and
            ' Nothing is returned.
            Dim cmdSelectCheck As New OleDb.OleDbCommand("SELECT area_temp.area_num" _
                    & " FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num" _
                    & " where dev_names.dev_name = ? ", con)
            cmdSelectCheck.Parameters.AddWithValue("@dev", system_device)
            m_objreadercmd = cmdSelectCheck.ExecuteReader()


            Do While m_objreadercmd.Read()
                If m_objreadercmd.Item(0) = intAreaId Then
                    blnIsInter = True
                    Exit Do
                End If
            Loop
            m_objreadercmd.Close()

        End If

        If blnIsInter = True Then
            blnIsInter = False
            ' At least one of the two devices must have area 0. strBackbone is the name of the
            ' first such device the reader returns, and the query does not fix that order.
            Dim cmdSelectCheck As New OleDb.OleDbCommand("SELECT area_temp.area_num,dev_names.dev_name" _
                    & " FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num" _
                    & " where dev_names.dev_name = ? or dev_names.dev_num = (SELECT dev_num" _
                    & " FROM interface_details_temp where interface_ip = ? )", con)
            cmdSelectCheck.Parameters.AddWithValue("@dev", system_device)
            cmdSelectCheck.Parameters.AddWithValue("@ip", strDevId)
            m_objreadercmd = cmdSelectCheck.ExecuteReader()

            Do While m_objreadercmd.Read()
                If m_objreadercmd.Item(0) = 0 Then
                    strBackbone = m_objreadercmd.Item(1)
                    blnIsInter = True
                    Exit Do
                End If

            Loop
            m_objreadercmd.Close()
        End If

        If blnIsInter = True Then
            ' gstrVLinkPair must already hold at least one element. An entry equal to remote &
            ' local means the other device has already made its call: "R1" stores "R1R2", then
            ' "R2" naming an "R1" address looks for "R1R2" and finds it.
            For j = 0 To UBound(gstrVLinkPair)
                If gstrVLinkPair(j) = strArea & system_device Then
                    blnIsInter = False
                    strTransit = system_device
                    ' The transit device is the local one unless the local device was taken as the
                    ' backbone holder; then it is the remote device.
                    If strBackbone = system_device Then
                        strTransit = strArea
                    End If


                    ' Sets con_to_backbone on every area row of the transit device.
                    Dim cmdConBack As New OleDb.OleDbCommand("UPDATE area_temp" _
                        & " SET  con_to_backbone  = true where dev_num = (SELECT dev_num FROM" _
                        & " dev_names where dev_name = ?)", con)
                    cmdConBack.Parameters.AddWithValue("@dev", strTransit)
                    cmdConBack.ExecuteNonQuery()

                    Dim cmdSelectChA As New OleDb.OleDbCommand("SELECT area_temp.area_num" _
                            & " FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num" _
                            & " where dev_names.dev_name = ? ", con)
                    cmdSelectChA.Parameters.AddWithValue("@dev", strTransit)

                    m_objreadercmd = cmdSelectChA.ExecuteReader()
                    Do While m_objreadercmd.Read()
                        ' Matches area_num only, so the same area numbers on other devices are
                        ' also set to true.
                        Dim cmdSelect As New OleDb.OleDbCommand("UPDATE area_temp" _
                       & " SET con_to_backbone = true" _
                       & " where area_num = " & m_objreadercmd.Item(0), con)
                        cmdSelect.ExecuteNonQuery()
                    Loop
                    m_objreadercmd.Close()

                    ' Removes entry j by shifting the later entries down: {"R1R2","R3R4"} with j =
                    ' 0 becomes {"R3R4","R3R4"} before the array is shrunk to {"R3R4"}.
                    For m = j To UBound(gstrVLinkPair) - 1
                        gstrVLinkPair(m) = gstrVLinkPair(m + 1)
                    Next m
                    ' A one-element array is blanked rather than shrunk, so UBound stays at 0 and
                    ' later calls can still index gstrVLinkPair.
                    If UBound(gstrVLinkPair) <= 0 Then
                        gstrVLinkPair(0) = ""
                        Exit For
                    End If
                    ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) - 1)
                    Exit For
                End If

            Next j
        End If
        ' No pending partner was found, so this call records its own half. An empty last slot is
        ' reused; otherwise the array grows by one.
        If blnIsInter = True Then
            If gstrVLinkPair(UBound(gstrVLinkPair)) <> "" Then
                ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) + 1)
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & strArea
            Else
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & strArea
            End If
        End If
skip_ISIT:

        ' strError is Nothing except in the stub-area case.
        Return strError
    End Function

    ''' <summary>
    ''' Builds the full command list for "?" typed on an empty line and leaves it in cmd_status.
    ''' </summary>
    Private Sub Help_CmdLinePrompt()

        Dim cmdQuestionmark As OleDbCommand
        Dim objReadercmd As OleDbDataReader

        Dim cmdGetCommands As OleDbCommand
        Dim strQmark As String
        ' The bare header also serves as the empty-result test at the end.
        strQmark = "" & vbCr & vbLf & "Possible completions:"
        If mode = "om" Then
            ' Operational mode lists only the commands1 rows for the device in use (ref =
            ' dev_used_ind).
            cmdGetCommands = New OleDbCommand("SELECT * from commands1" _
                 & " where commandmode = 'om'" _
                & " and ref=" & dev_used_ind _
              & " ORDER BY command  ", con)
            objReadercmd = cmdGetCommands.ExecuteReader()
            Do While objReadercmd.Read
                ' Pads names to column 14, which assumes names of at most 14 characters because
                ' Space rejects a negative count. A null description shows as blank.
                strQmark = strQmark & vbCr & vbLf & objReadercmd("command") _
                    & Space(14 - Len(objReadercmd("command"))) _
                    & (IIf(IsDBNull(objReadercmd("command_desc")), "", objReadercmd("command_desc")))
            Loop
            objReadercmd.Close()
        Else
            ' Configuration mode lists every configmode_cmds1 row, with no device filter.
            cmdGetCommands = New OleDbCommand("SELECT * from configmode_cmds1 ORDER BY command ", con)
            objReadercmd = cmdGetCommands.ExecuteReader()
            Do While objReadercmd.Read
                Dim strtemp As String
                strtemp = IIf(IsDBNull(objReadercmd("command_desc")), "", objReadercmd("command_desc"))
                ' Descriptions of 93 characters or more are split after character 80, and the rest
                ' goes on a new line indented 13 spaces. A 100-character text gives 80 + newline +
                ' 13 spaces + 20; a 90-character text stays on one line.
                If Len(strtemp) >= 13 + 80 Then

                    strtemp = Mid(strtemp, 1, 80)
                    Dim strtemp1 As String
                    strtemp1 = Mid(objReadercmd("command_desc"), 81)
                    strtemp = strtemp & vbCr & vbLf & Space(13) & strtemp1
                End If

                strQmark = strQmark & vbCr & vbLf & objReadercmd("command") _
                    & Space(14 - Len(objReadercmd("command"))) _
                    & (strtemp)

            Loop
            objReadercmd.Close()
        End If
        cmd_status = strQmark
        If cmd_status = "" & vbCr & vbLf & "Possible completions:" Then
            cmd_status = cmd_status & vbCr & vbLf & "Commands Not Available"
        End If


    End Sub
    ''' <summary>
    ''' Builds configuration-mode completions for the first word, leaves them in cmd_status, and
    ''' returns False when nothing matched.
    ''' </summary>
    Private Function Help_Conf_FirstLevel(ByVal config_cmd As String) As Boolean
        Dim cmdQuestionmark As OleDbCommand
        Dim objReadercmd As OleDbDataReader
        Dim RstConfirst As OleDbCommand
        Dim boolear As Boolean
        Dim strQmark_secondlevel As String
        Dim strQmark As String
        strQmark = "" & vbCr & vbLf & "Possible completions:"
        boolear = True
        ' The appended % turns the word into a LIKE prefix pattern: "se" becomes "se%".
        config_cmd = config_cmd & "%"
        ' help_CmdComplete sets Hlp_CmdMid to False before each of its calls, so from there the
        ' Else branch runs.
        If Hlp_CmdMid = True Then
            cmdQuestionmark = New OleDbCommand("SELECT * from configmode_cmds1" _
            & " where command like ? ", con)
            cmdQuestionmark.Parameters.AddWithValue("@cmd", config_cmd)
            objReadercmd = cmdQuestionmark.ExecuteReader()
            Do While objReadercmd.Read

                strQmark = strQmark & vbCr & vbLf & objReadercmd("command")
                ' The column here is 40 wide, not 14 as in Help_CmdLinePrompt.
                strQmark = strQmark & Space(40 - Len(objReadercmd("command"))) _
                    & (IIf(IsDBNull(objReadercmd("command_desc")), "", objReadercmd("command_desc")))

            Loop
            objReadercmd.Close()
        Else
            cmdQuestionmark = New OleDbCommand("SELECT * from configmode_cmds1" _
                & " where command like ? ", con)
            cmdQuestionmark.Parameters.AddWithValue("@cmd", config_cmd)

            objReadercmd = cmdQuestionmark.ExecuteReader()

            ' The prefix match only tests for existence: if any configmode_cmds1 command matches,
            ' the list shown is every config-mode command in commands1 for the device, not only
            ' the matching ones.
            If objReadercmd.HasRows = True Then
                objReadercmd.Close()

                RstConfirst = New OleDbCommand("SELECT * From commands1" _
                    & " WHERE commandmode = 'cm'" _
                     & " and ref=" & dev_used_ind _
                     & " order by command", con)
                objReadercmd = RstConfirst.ExecuteReader()
                Do While objReadercmd.Read

                    strQmark = strQmark & vbCr & vbLf & objReadercmd("command")
                    strQmark = strQmark & Space(40 - Len(objReadercmd("command"))) _
                        & (IIf(IsDBNull(objReadercmd("command_desc")), "", objReadercmd("command_desc")))

                Loop
                objReadercmd.Close()
            Else
                objReadercmd.Close()
            End If
        End If

        cmd_status = strQmark
        ' Only the header means nothing was listed, so the caller is told to stop.
        If cmd_status = "" & vbCr & vbLf & "Possible completions:" Then
            boolear = False

            cmd_status = cmd_status & vbCr & vbLf & "Commands Not Available"
        End If
        Help_Conf_FirstLevel = boolear
    End Function
    ''' <summary>
    ''' Handles "?" after typed text. It resets the help state and, in configuration mode, answers
    ''' single-word input itself; other input goes to check_help_commandinfirstlevel.
    ''' </summary>
    Private Sub help_CmdComplete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        Dim strSecondWord As String
        Dim command_mode As String
        Dim i As Integer

        cmd_help = "" & vbCr & vbLf & "Possible completions:"
        ' strSecondWord is set here but not read again in this method.
        strSecondWord = Space(40 - Len("carriage return")) & "Press Enter"
        cmd_response = ""
        ' Clears the ten entries of the shared commands array before a new lookup.
        For i = 0 To 9
            commands(i) = ""
        Next
        If mode = "om" Then
            ' With this prefix, word index 1 is the first typed word in operational mode: "show
            ' route" becomes "omcmd show route", and cmd_words(1) is "show".
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If

        ' Quotes are doubled, and "[" is written "[[]" so LIKE matches it literally.
        cmd_typed_banner = VB.Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = VB.Replace(cmd_typed_banner, "[", "[[]")
        cmd_typed_split = VB.Split(cmd_typed_banner, " ")
        Dim cmd_words() As String
        cmd_words = VB.Split(cmd_typed_banner, " ")
        If mode = "cm" Then
            ' Uses the raw cmd_typed, without the escaping above. A False result exits with
            ' cmd_status already holding "Commands Not Available".
            If InStr(cmd_typed, " ") = 0 Then
                Hlp_CmdMid = False
                If Help_Conf_FirstLevel(cmd_typed) = False Then
                    Exit Sub
                End If
            End If
            ' One word after splitting the escaped banner: the first-level list is rebuilt from
            ' that word and the method ends, ignoring the result.
            If UBound(cmd_typed_split) = 0 Then
                Hlp_CmdMid = False
                Help_Conf_FirstLevel(cmd_typed_split(0))
                Exit Sub
            End If

        End If

        ' In configuration mode cmd_words(1) is the second typed word; in operational mode it is
        ' the first, because of the "omcmd " prefix.
        check_help_commandinfirstlevel(cmd_words(1), cmd_typed)

        cmd_status = cmd_help
        ' If cmd_help still holds only the header, the status says no commands are available.
        If cmd_status = "" & vbCr & vbLf & "Possible completions:" Then

            cmd_status = cmd_status & vbCr & vbLf & "Commands Not Available"
        End If
    End Sub

End Class
