#Region "imports"
Option Explicit On
Imports System.Data.OleDb
Imports System.Math
#End Region
Partial Module modsim
#Region "Declarations"
#Region "Database Related"
    '*************************************************************************
    '* Date Available Project         Developer     Comments.
    '*************************************************************************
    ' Variables that are used for database related access.
#End Region
#Region "Common Variables"
    '*****************************************************************
    'Common Variables that are used in several function.
    'DestinationIp - Ip entered in the DestinationIP field.
    'currentip_index -  Index of the array IPAddress  
    'path_intiindex - Initialization point of the beginning of a path.
    'all_paths - An array to store all paths.
    'path - An array to store a path.
    'used_ip - An array to store ip already available in a path.
    'temp_path - A temporary array to store path.
    'path_exists - A flag to determine if a path is already present in all_paths.
    'IpAddress - An array to store the ip addresses of the next hop device.
    'system_device - Name of the source device.
    '*****************************************************************
    '****************************************************************************
#End Region
#End Region

#Region "Condition to fetch other IP's associated with next hop device"
#Region "Functions used for loop control"
    'Checks if the next hop ip is the destination ip. If not, the path is cut back to the ip address before
    'the last ip address of the IpAddress array.
    Private Function condfor_liszero(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, _
                                                ByVal strNxtIFaceName As String, ByVal k As Integer) As Boolean
        Dim ipup As Boolean = False
        Dim strIp As String = nexthop_ip1
        If strIp <> "" And strIp <> "UA" Then ipup = interfaceup_check(strIp)
        ' Returns True only when nexthop_ip1 is the destination and its interface is up. Otherwise
        ' the result stays False and path is cut back as below.
        If nexthop_ip1 = DestinationIp And ipup Then
            condfor_liszero = True
        Else
            Dim strLastIp As String = IpAddress(k)
            k = k - 1
            For i As Integer = 0 To UBound(path)
                If path(i) = strLastIp Then
                    ReDim Preserve path(i - 1)
                    Exit For
                End If
            Next
        End If
    End Function

    'Adds the ip addresses of the next hop device which are up and not yet used to the IpAddress array.
    'Returns the result flag and the index of the last ip address, separated by "#".
    Private Function condfor_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, _
                                                ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        'com - OleDbCommand object.
        'rdr - OleDbDataReader object.
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim upperIndex, ipIndex As Integer
        Dim ipup As Boolean
        Dim strIp, strInterface As String
        Dim cond, ipUsed As Boolean
        Dim strResult As String = ""
        Dim found As Boolean = False
        ' When l is negative neither branch runs, and the result carries False with k unchanged.
        If l > 0 Then
            com = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                       "interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                   "interface_details_pmt.dev_num where dev_names.dev_name = ? ", Connection)
            com.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            rdr = com.ExecuteReader
            ' The array grows by l slots, so l must be the count from condtocheckfor_l1 for the
            ' same device and arguments. Both apply the same filters, and more qualifying rows
            ' than l would index past upperIndex. Example: UBound 2 and l = 2 give upperIndex 4,
            ' with writes starting at 3.
            upperIndex = l + UBound(IpAddress)
            ipIndex = UBound(IpAddress) + 1
            ReDim Preserve IpAddress(upperIndex)
            While rdr.Read
                ' ipup is reset for every row, so a row rejected by the first test cannot pass the
                ' second on the previous row's result.
                ipup = False
                If (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                    strIp = rdr.Item(1)
                    strInterface = rdr.Item(3)
                    ipup = interfaceup_check(strIp)
                    cond = True
                    If strSrcIFaceProt = "o" Then
                        cond = False
                        cond = ospf_area_cond_check(nexthop_ip1, strIp, strNxtIFaceName, strInterface)
                    End If
                End If
                ' "Unassigned" is matched case-insensitively, while "UA" and "" are compared
                ' exactly.
                If (rdr.Item(1) <> nexthop_ip1) And (rdr.Item(1) <> "UA" And rdr.Item(1) <> "") And (StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0) _
                    And (ipup) And (cond) Then
                    'check if the ip address is already used in the current path.
                    ipUsed = False
                    ' Addresses already in used_ip are skipped so a path does not return to an
                    ' address it has passed. condtocheckfor_l1 applies the same exclusion, so its
                    ' count matches what is written here.
                    For t As Integer = 0 To UBound(used_ip)
                        If rdr.Item(1) = used_ip(t) Then
                            ipUsed = True
                            Exit For
                        End If
                    Next
                    If Not ipUsed Then
                        IpAddress(ipIndex) = rdr.Item(1)
                        ipIndex = ipIndex + 1
                    End If
                End If
            End While
            rdr.Close()
            ' k becomes the index of the last address written. In the example above, with both
            ' rows accepted, k is 4.
            k = ipIndex - 1
        ElseIf l = 0 Then
            ipup = False
            strIp = nexthop_ip1
            If strIp <> "" And strIp <> "UA" Then ipup = interfaceup_check(strIp)
            If nexthop_ip1 = DestinationIp And ipup Then
                found = True
                ' The flag and index are packed into one string such as "True#4" or "False#3".
                ' CStr of a Boolean gives "True" or "False".
                strResult = CStr(found) & "#" & CStr(k)
                Return strResult
            End If
            ' When the destination is not reached, path is cut back to just before the entry equal
            ' to IpAddress(k). A match at index 0 leaves path empty and no match leaves it
            ' unchanged. The decremented k is what gets returned.
            Dim strLastIp As String = IpAddress(k)
            k = k - 1
            For i As Integer = 0 To UBound(path)
                If path(i) = strLastIp Then
                    ReDim Preserve path(i - 1)
                    Exit For
                End If
            Next
        End If
        strResult = CStr(found) & "#" & CStr(k)
        Return strResult
    End Function

    'Counts the ip addresses of the next hop device which are up and not yet used in the current path.
    Private Function condtocheckfor_l1(ByVal nexthop_dev1 As String, ByVal strSrcIFaceProt As String, ByVal nexthop_ip1 As String, _
                                                ByVal strNxtIFaceName As String) As Integer
        ' The filters here must stay identical to the ones in condfor_l1, since that function
        ' sizes IpAddress from this count.
        Dim count As Integer = 0
        Dim com As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                        "interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                    "interface_details_pmt.dev_num where dev_names.dev_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        Dim rdr As OleDbDataReader = com.ExecuteReader
        Dim ipup As Boolean
        Dim strIp, strInterface As String
        Dim cond As Boolean
        While rdr.Read
            ipup = False
            If (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                strIp = rdr.Item(1)
                strInterface = rdr.Item(3)
                ipup = interfaceup_check(strIp)
                cond = True
                If strSrcIFaceProt = "o" Then
                    cond = False
                    cond = ospf_area_cond_check(nexthop_ip1, strIp, strNxtIFaceName, strInterface)
                End If
            End If
            If (rdr.Item(1) <> nexthop_ip1) And (rdr.Item(1) <> "UA" And rdr.Item(1) <> "") And (StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0) _
                And (ipup) And (cond) Then
                Dim ipUsed As Boolean = False
                For n As Integer = 0 To UBound(used_ip)
                    If rdr.Item(1) = used_ip(n) Then
                        ipUsed = True
                        Exit For
                    End If
                Next
                If Not ipUsed Then count = count + 1
            End If
        End While
        rdr.Close()
        Return count
    End Function

    '**********************************************************************************************
    'Date available         Comments
    'Feb 19                 First draft of comments.
    '**********************************************************************************************
    'Function is used to fetch device and interface information from the interace_details_pmt table
    'after checking if the address of the next hop destination is not equal to the destination ip entered by the user.
    ' The first condition evalutes if other addresses are associated with the next hop device.
    ' The second condition checks if the interface passed through as the parameter is up. Only active interfaces and those which are not "UA" will be considered.
    ' The third condition checks if the IP address is the destination ip entered by the user.

    Private Function fetch_otheripdet(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, _
                                                ByVal strNxtIFaceName As String) As Boolean
        'com - OleDbCommand object.
        'rdr - OleDbDataReader object.
        'ipup - Flag used to determine if Interface is up
        'cond - Flag used to hold condition results.
        Dim ipup, cond As Boolean
        Dim com As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                        "interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                    "interface_details_pmt.dev_num where dev_names.dev_name = ?", Connection)
        com.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        Dim rdr As OleDbDataReader = com.ExecuteReader
        While rdr.Read
            ' Condition to check for other IP address other than the next hop ip address.
            If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" And rdr.Item(1) <> nexthop_ip Then
                Dim strnxthop_ip As String = rdr.Item(1)
                Dim nxtifacename As String = rdr.Item(3)
                ipup = False
                ipup = interfaceup_check(strnxthop_ip)
                cond = True
                If strSrcIFaceProt = "o" Then
                    cond = False
                    cond = ospf_area_cond_check(nexthop_ip, strnxthop_ip, strNxtIFaceName, nxtifacename)
                End If
            End If
            'if other address are available with the next hop destination and if it is the destination ip and if the interface is up.
            If (rdr.Item(1) = DestinationIp) And (ipup) And (cond) Then
                fetch_otheripdet = True
                rdr.Close()
                Exit Function
            End If
        End While
        rdr.Close()
    End Function
#Region "Condition to fetch IP address other than next hop ip address being checked"
    '***************************************************************************************
    'Date available         Comments
    'Mar 12 - 6th iteration File: modSim.vb 
    '***************************************************************************************
    Private Sub condfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, _
                                          ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)
        'com - OleDbCommand object.
        'rdr - OleDbDataReader object.
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim nexthop_ip1, strInterface As String
        Dim ipup As Boolean
        Dim cond As Boolean
        Dim j, k As Integer
        'checking if there are other ip address.
        If l > 0 Then
            com = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                       "interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                                   "interface_details_pmt.dev_num where dev_names.dev_name = ?", Connection)
            com.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            rdr = com.ExecuteReader
            ' IpAddress is resized to exactly l slots and refilled from index 0. For that reason l
            ' must equal the count from condtocheckfor_l with the same arguments.
            ReDim Preserve IpAddress((l) - 1)
            '*****************************************
            'variable to hold number of ip address 
            'currently alloted to the current index position of the IpAddress array.
            '*******************************************
            j = 0
            'fetching ip addresses with their interface name.
            While rdr.Read
                ipup = False
                If (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                    nexthop_ip1 = rdr.Item(1)
                    strInterface = rdr.Item(3)
                    ipup = interfaceup_check(nexthop_ip1)
                    cond = True
                    If strSrcIFaceProt = "o" Then
                        cond = False
                        cond = ospf_area_cond_check(nexthop_ip, nexthop_ip1, strNxtIFaceName, strInterface)
                    End If
                End If
                ' Unlike condfor_l1, addresses in used_ip are not excluded here, which matches the
                ' count from condtocheckfor_l.
                If (rdr.Item(1) <> nexthop_ip) And (rdr.Item(1) <> "UA" And rdr.Item(1) <> "") And (StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0) _
                    And (ipup) And (cond) Then
                    IpAddress(j) = rdr.Item(1)
                    j = j + 1
                End If
            End While
            rdr.Close()
            ' k is the last filled index, or -1 when no row qualified.
            k = j - 1
        Else
            ' With no other addresses, k is -1 and path is reset to a single empty slot before
            ' condfor_k runs.
            k = -1
            ReDim path(0)
            uip_index1 = 0
        End If
        'centralised function - condfor_k (Used to check if current index nexthopip variable holds the address of the current index position of the IpAddress array.)
        '*******************************************************************************************
        '                        CONDITION TO CHECK FOR NEXT HOP IP ADDRESS
        'Date available         Comments
        'Dec 12                 condition to check nexthop ip,k - index of the IpAddress array. used as a paprameter
        'Feb 12                 condfor_k - function Code seperated to a function which is called by a given control flow.
        '*******************************************************************************************
        condfor_k(k, uip_index, strSrcIFaceProt)
    End Sub

    'Counts the ip addresses of the next hop device other than the next hop ip address which are up.
    Private Function condtocheckfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, _
                                          ByVal strNxtIFaceName As String) As Integer
        'com - OleDbCommand object.
        'rdr - OleDbDataReader object.
        Dim com As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strIp, strInterface As String
        Dim ipup As Boolean
        Dim cond As Boolean
        ' This count includes addresses already in used_ip, unlike condtocheckfor_l1.
        Dim count As Integer = 0
        com = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip," & _
                   "interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = " & _
                               "interface_details_pmt.dev_num where dev_names.dev_name = ?", Connection)
        com.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        rdr = com.ExecuteReader
        While rdr.Read
            ipup = False
            If (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                strIp = rdr.Item(1)
                strInterface = rdr.Item(3)
                ipup = interfaceup_check(strIp)
                cond = True
                If strSrcIFaceProt = "o" Then
                    cond = False
                    cond = ospf_area_cond_check(nexthop_ip, strIp, strNxtIFaceName, strInterface)
                End If
            End If
            If (rdr.Item(1) <> nexthop_ip) And (rdr.Item(1) <> "UA" And rdr.Item(1) <> "") And (StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0) _
                And (ipup) And (cond) Then count = count + 1
        End While
        rdr.Close()
        Return count
    End Function
#End Region
#End Region
#End Region
#Region "CONDITION TO CHECK IF THE ROUTE PASSES THROUGH AREAS WITH NO ACTUAL DIRECT BACKBONE"

    '*****************************************************************************
    '*****************************
    'This function is used to evaluate conditions for the network 3a.txt to stop backtracing a path.

    '************************************************************************
    'Comments.
    'Date available         Comments.
    'Mar 12 Creation File modsim.VB
    'Mar 25 Comments added.
    '        Implicit call between the function calculta_par and ospf_area_cond_check.
    '               - Direct backbone (Area 0) Check.
    '               - Evaluate Area Connection to Backbone.
    '*************************************************************************
    Public Function ospf_area_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, _
                                        ByVal strNxtIFace As String) As Boolean
        ' True when both interfaces run OSPF ("o") and they share an area number. It is also True
        ' when both areas are connected to the backbone and the area types form an accepted pair,
        ' D or S at the source and D, S or T at the next hop.
        Dim area_num, area_num1 As Integer
        Dim device, device1 As Integer
        'Local variables to store the area types.
        Dim strArea, strArea1 As String
        strArea = ""
        strArea1 = ""
        'Initialize Boolean Flag
        ospf_area_cond_check = False
        Dim com As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        com.Parameters.AddWithValue("?", If(system_device, ""))
        Dim rdr As OleDbDataReader = com.ExecuteReader()
        ' Each Read here expects a row. When the name or address is missing, reading the field
        ' throws instead of returning False.
        rdr.Read()
        device = rdr("dev_num")
        rdr.Close()

        'Check if the interface on the source device is OSPF enabled.
        com = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", Connection)
        com.Parameters.AddWithValue("?", If(strIp, ""))
        rdr = com.ExecuteReader()
        rdr.Read()
        If (rdr("interface_protocol") = "o") Then
            ospf_area_cond_check = True
            ' device is replaced by the owner of strIp, so the area lookups below use the device
            ' of strIp.
            device = rdr("dev_num")
        End If
        rdr.Close()
        'Basic check is to find out the next hop deivce is OSPF enablaed.
        If (Not ospf_area_cond_check) Then
            Exit Function
        End If
        ospf_area_cond_check = False
        com = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", Connection)
        com.Parameters.AddWithValue("?", If(strNxtHopIP, ""))
        rdr = com.ExecuteReader()
        rdr.Read()
        If (rdr("interface_protocol") = "o") Then
            ospf_area_cond_check = True
            device1 = rdr("dev_num")
        End If
        rdr.Close()
        If (Not ospf_area_cond_check) Then
            Exit Function
        End If
        ospf_area_cond_check = False
        'Basic check satisfied if device1 is ospf and returns true. 
        'Find the Area_num for the source Device.
        com = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", Connection)
        com.Parameters.AddWithValue("?", device)
        com.Parameters.AddWithValue("?", If(strIFace, ""))
        rdr = com.ExecuteReader()
        ' With no area row, the area number stays 0 and the type stays "". Such an interface
        ' compares as area 0 and fails the type test.
        If (rdr.HasRows) Then
            rdr.Read()
            area_num1 = rdr(0)
            strArea = rdr(1)
        End If
        rdr.Close()
        com = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", Connection)
        com.Parameters.AddWithValue("?", device1)
        com.Parameters.AddWithValue("?", If(strNxtIFace, ""))
        rdr = com.ExecuteReader()
        If (rdr.HasRows) Then
            rdr.Read()
            area_num = rdr(0)
            strArea1 = rdr(1)
        End If
        rdr.Close()
        'Check if the area at the source device is the same as that of the destination device.
        If (area_num1 = area_num) Then
            ospf_area_cond_check = True
            Exit Function
        End If
        com = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = ? and area_num = ?", Connection)
        com.Parameters.AddWithValue("?", device)
        com.Parameters.AddWithValue("?", area_num1)
        rdr = com.ExecuteReader()
        rdr.Read()
        'if the source Area is not connected to the backbone AREA then return false which exit the route tracing.
        If (rdr("con_to_backbone") = False) Then
            rdr.Close()
        Else
            rdr.Close()
            'Check if the area of the next hop device is connected to the backbone AREA 
            com = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = ? and area_num = ?  ", Connection)
            com.Parameters.AddWithValue("?", device1)
            com.Parameters.AddWithValue("?", area_num)
            rdr = com.ExecuteReader()
            rdr.Read()
            If rdr("con_to_backbone") = True Then
                ospf_area_cond_check = True
                rdr.Close()
            End If
            rdr.Close()
            If (Not ospf_area_cond_check) Then
                Exit Function
            Else
                ospf_area_cond_check = False
                'if the source Area is already directly connected to the destination AREA then continue with the next condition .Change this Condition if Routing Table needs to be Implemented
                If (((strArea = "D") Or (strArea = "S")) And ((strArea1 = "D") Or (strArea1 = "S") Or (strArea1 = "T"))) Then
                    ospf_area_cond_check = True
                End If
            End If

        End If
    End Function
#End Region

    'Calculate_par procedure is implicitly called by the backbone() proceure. It calculates the path and stores the IP address details
    'into the all_paths array.
#Region "CALCULATE PATH"
    '****************************************************************************************************************
    'Date available         Comments
    'Jan 26                 added condition to check whether all_paths already holds the path.
    '                       if path does not exist, then add path in all_paths array.
    '		                            
    'Feb 16                 Code added to include Interface (OSPF) with protocol check.
    ' Combined variable current_des_ip1 and nexthop_ip1 (freq use) to current_ip
    'Mar 1                  Changed name / Cleared Un wanted Code
    'Mar 30                 Variables Removed and Break statment added in the If condition checking for exixting path.
    '*******************************************************************************************************************
    Private Sub calculate_path()
        Dim k As Integer
        ' temp_path holds the prefix all_paths(path_intiindex .. currentip_index - 1) followed by
        ' path. For example, path UBound 2 with path_intiindex 5 and currentip_index 7 gives
        ' UBound 4: two prefix entries, then three path entries. Each prefix entry equal to
        ' DestinationIp is skipped and leaves one empty slot at the end.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        'Declaration
        'i - Index used as an Index to fill in the temp_path array
        Dim i As Integer = 0
        Dim current_ip As String
        'endloop - Variable to hold the last index position of the path duplicate in all_paths 
        Dim endloop, h, m As Integer
        'Seperating ip address in current path from path varaible to temp_path variable. Used to check if path already exists in all_paths. 
        For h = path_intiindex To currentip_index - 1
            If all_paths(h) <> DestinationIp Then
                temp_path(i) = all_paths(h)
                i = i + 1
            End If
        Next

        For m = 0 To UBound(path)
            temp_path(i) = path(m)
            i = i + 1
        Next

        'used in duplicate check for all_path. if path is not already available in all_path variable, then add the path information.
        current_ip = temp_path(0)
        path_exists = False

        For h = 0 To UBound(all_paths)
            If current_ip = all_paths(h) Then
                ' h is advanced inside the loop so the comparison walks along the stored path.
                ' After an early stop the outer loop goes on from the advanced position.
                h = h + 1
                'used in duplicate check to add ip addresses of the current path. Exits nested loop if path is already there.
                For m = 1 To UBound(temp_path)
                    If temp_path(m) = all_paths(h) Then
                        path_exists = True
                        h = h + 1
                        Continue For
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
                'exit for the second for loop if path already exists in all_paths variable
                If path_exists Then
                    Exit For
                End If
            End If
        Next

        'due to the check "currentheader=headers of current path" in the for loop is ignored during the last iteration.
        'to handle such situations code has been added to handle problematic head values.
        Dim lckip As Boolean
        lckip = False
        'used to evaluate if issue is due to a formation of temporary loop
        For h = path_intiindex To currentip_index - 1
            If all_paths(h) <> DestinationIp Then
                For k = 0 To UBound(path)
                    If path(k) = all_paths(h) Then
                        lckip = True
                        Exit For
                    End If
                Next
            End If
        Next

        ' if the path is not already present in the all_paths variable then add the path and its associated ip details to the all_paths variable.
        'all_paths_ind - Array holding the to the head of each path in all_paths variable

        If Not (lckip) And Not (path_exists) Then
            ' Appending starts at the current UBound, so the spare last slot left by the previous
            ' append is overwritten. For example, with all_paths UBound 9, path UBound 2 and two
            ' prefix entries, the new UBound is 2 + 9 + 1 + 2 = 14. Entries go to 9..13 and slot
            ' 14 stays empty as the next spare.
            endloop = UBound(all_paths)
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))

            For h = path_intiindex To currentip_index - 1
                If all_paths(h) <> DestinationIp Then
                    all_paths(endloop) = all_paths(h)
                    endloop = endloop + 1
                End If
            Next

            For m = 0 To UBound(path)
                all_paths(endloop) = path(m)
                endloop = endloop + 1
            Next

            ' all_paths_ind records the UBound after the append. That is the spare slot just past
            ' this path and also where the next path starts, so in the example above it records
            ' 14. Prefix entries skipped as DestinationIp leave extra empty slots before that
            ' mark.
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If
    End Sub
#End Region

#Region "CHECK AREA0 BRIDGE CONDITION"
    '************************************************************************
    '*****************
    '*******************
    'Date available         Comments.
    'Feb 22                 Comments added.
    '                       code to check if area 0 bridge condition added.
    'Features              Implemented:
    '                       Implicit call between the function calculta_par and ospf condition check.
    '                               - Direct backbone Check.
    '                               - Via a different Area 
    'Changes
    'Mar 12 - 6 - 3rd iteration  - Changes made appropriately to call strNxtIFaceName instead of the strNxtIfaceName
    '                                                                

    Public Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, _
                                        ByVal strNxtIFace As String) As Boolean
        ' These are the same OSPF and area-number tests as in ospf_area_cond_check, without the
        ' backbone and area-type steps. The result is True only when both interfaces run OSPF and
        ' their area numbers are equal, with 0 used when no area row exists.
        Dim area_num, area_num1 As Integer

        ospf_cond_check = False
        Dim device, device1 As Integer
        Dim com As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        com.Parameters.AddWithValue("?", If(system_device, ""))
        Dim rdr As OleDbDataReader = com.ExecuteReader()
        rdr.Read()
        device = rdr("dev_num")
        rdr.Close()
        'Check if the interface on the source device is OSPF enabled.

        com = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", Connection)
        com.Parameters.AddWithValue("?", If(strIp, ""))
        rdr = com.ExecuteReader()
        rdr.Read()

        If (rdr("interface_protocol") = "o") Then
            ospf_cond_check = True
            device = rdr("dev_num")

        End If

        rdr.Close()
        'Basic check is to find out the next hop deivce is OSPF enablaed.

        If (Not ospf_cond_check) Then
            Exit Function
        End If
        ospf_cond_check = False

        com = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", Connection)
        com.Parameters.AddWithValue("?", If(strNxtHopIP, ""))
        rdr = com.ExecuteReader()
        rdr.Read()

        If (rdr("interface_protocol") = "o") Then
            ospf_cond_check = True
            device1 = rdr("dev_num")

        End If

        rdr.Close()

        If (Not ospf_cond_check) Then
            Exit Function
        End If
        ospf_cond_check = False
        'Basic check satisfied if device1 is ospf and returns true.
        'Find the Area_num for the source Device.

        com = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", Connection)
        com.Parameters.AddWithValue("?", device)
        com.Parameters.AddWithValue("?", If(strIFace, ""))
        rdr = com.ExecuteReader()
        If (rdr.HasRows) Then
            rdr.Read()
            area_num1 = rdr(0)
        End If
        rdr.Close()
        com = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", Connection)
        com.Parameters.AddWithValue("?", device1)
        com.Parameters.AddWithValue("?", If(strNxtIFace, ""))
        rdr = com.ExecuteReader()
        If (rdr.HasRows) Then

            rdr.Read()
            area_num = rdr(0)
        End If
        rdr.Close()
        'Check if the area at the source device is the same as that of the destination device.

        If (area_num1 = area_num) Then
            ospf_cond_check = True
        End If
    End Function
#End Region
End Module
