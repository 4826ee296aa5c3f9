' Builds the text replies for interface detail and summary, chassis hardware, chassis environment,
' PIC slot and logged-in user queries about the device named by system_device. Each function
' queries that device through Connection, mostly for its model name or its interface rows, and
' then fills in or picks one of several fixed reply templates. The two interface functions also
' call fndspeedofinterfacetype, which scans the jconfig_buf.jcf file under App_path for the
' device's section and returns one interface's speed setting. A function returns an empty string
' when no template fits the model or interface type.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' Builds the detailed status reply for the single interface named in commands(2). The model
    ''' name and the interface's addresses and status come from two queries, and the speed comes
    ''' from the configuration file. The interface-name prefix before the first dash then picks one
    ''' of six fixed templates, and these values are placed into it.
    ''' </summary>
    Private Function functoret_interfaces_det() As String
        Dim command As String
        Dim parameters() As String
        Dim temp_var As String = ""
        Dim temp_var1 As String = ""
        Dim temp_var2 As String = ""
        Dim temp_var3 As String = ""
        Dim speedofinterface As String
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim modelname As String = ""
        Dim ret_str As String
        ret_str = ""
        ' commands(2) serves both as the interface_name query value and as the name printed in the
        ' reply, so it must match the stored interface name as written.
        command = commands(2)
        parameters = Split(command, "-")
        ' The prefix is trimmed only when a dash is present; for "fe-0/0/2" it is "fe". A name
        ' with no dash leaves parameters(0) as the whole untrimmed name, and that matches no
        ' branch below unless it equals a prefix itself.
        If UBound(parameters) > 0 Then parameters(0) = Trim(parameters(0))
        speedofinterface = fndspeedofinterfacetype(command)
        ' SONET interfaces keep the bare configured value because their template prints it as is.
        ' Other types get "bps" added, so a configured "100m" becomes "100mbps". A value of
        ' "unassigned" is left unchanged for every type.
        If Not speedofinterface = "unassigned" And Not parameters(0) = "so" Then
            speedofinterface = speedofinterface & "bps"
        End If
        ret_str = ""
        ' Only the third column, the model name, is used. When the device has no model row, the
        ' model stays empty, and this only matters for the "ge" branch below.
        dbcommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", Connection)
        ' If(system_device, "") gives the parameter a string value even when no device name is
        ' set, so the query matches no row instead of binding Nothing.
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        If dbreader.HasRows Then
            dbreader.Read()
            modelname = dbreader.Item(2)
        End If
        ' The same Connection runs the next query, so this reader is closed before a new one is
        ' opened on it.
        dbreader.Close()
        ' Reads the local address, status and destination address for this device and interface.
        ' When no row is found, all three text values stay empty and the template prints blank
        ' fields in their place.
        dbcommand = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_details_pmt.interface_name=?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        ' The interface name goes through the same empty-string substitution as the device name.
        dbcommand.Parameters.AddWithValue("@interface_name", If(command, ""))
        dbreader = dbcommand.ExecuteReader
        If dbreader.HasRows Then
            dbreader.Read()
            temp_var = dbreader.Item(0)
            temp_var3 = dbreader.Item(2)
            ' The status column is compared as a Boolean. Each template's first line shows the
            ' resulting "Enabled"/"Disabled" and "up"/"down" pair.
            If dbreader.Item(1) = True Then
                temp_var1 = "Enabled"
                temp_var2 = "up"
            ElseIf dbreader.Item(1) = False Then
                temp_var1 = "Disabled"
                temp_var2 = "down"
            End If
        End If
        dbreader.Close()
        ' Only the first matching branch builds text. Each template combines the looked-up name,
        ' status, speed and addresses with fixed counters, flags and hardware addresses that are
        ' the same on every call.
        If parameters(0) = "fe" Then
            ret_str = "Physical interface: " & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "Interface index: 128, SNMP ifIndex: 22" & vbCrLf & "Link-level type: Ethernet, MTU: 1514, Speed: " & speedofinterface & ", Loopback: Disabled, Source filtering: Disabled, Flow control: Enabled" & vbCrLf & "Device flags   : Present Running" & vbCrLf & "Interface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & "CoS queues     : 4 supported, 4 maximum usable queues" & vbCrLf & "Current address: 00:05:85:02:38:00, Hardware address: 00:05:85:02:38:00" & vbCrLf & "Last flapped   : 2006-01-20 14:50:58 PST (2w4d 00:44 ago)" & vbCrLf & "Input rate     : 0 bps (0 pps)" & vbCrLf & "Output rate    : 0 bps (0 pps)" & vbCrLf & "Active alarms  : None" & vbCrLf & "Active defects : None" & vbCrLf & "Logical interface " & command & ".0 (Index 66) (SNMP ifIndex 198)" & vbCrLf & "Flags: SNMP-Traps Encapsulation: ENET2" & vbCrLf & "Protocol inet, MTU: 1500" & vbCrLf & "Flags: None" & vbCrLf & "Addresses, Flags: Is-Preferred Is-Primary" & vbCrLf & "Destination: " & temp_var3 & " , Local: " & temp_var & " , Broadcast: 10.10.10.255"
        ElseIf parameters(0) = "ge" And (modelname = "M7i" Or modelname = "M10i") Then
            ret_str = "Physical interface:" & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "Interface index : 167, SNMP ifIndex: 35" & vbCrLf & "Link-level type : 52, MTU: 1522, Speed: " & speedofinterface & ", Loopback: Disabled," & vbCrLf & "Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & "Remote fault    : Online" & vbCrLf & "Device flags    : Present RunningInterface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & "CoS queues      : 4 supported, 4 maximum usable queues" & vbCrLf & "Current address : 00:05:85:4a:e9:7c, Hardware address : 00:05:85:4a:e9:7c" & vbCrLf & "Last flapped    : 2006-08-10 17:25:10 PDT (00:01:08 ago)" & vbCrLf & "Input rate      : 0 bps (0 pps)" & vbCrLf & "Output rate     : 0 bps (0 pps" & vbCrLf & "Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & "Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & "Active alarms  : None" & vbCrLf & "Active defects : None" & vbCrLf & "Logical interface " & command & ".0 (Index 72) (SNMP ifIndex 69) " & vbCrLf & "  Flags: SNMP-Traps 0x4000VLAN-Tag [ 0x8100.512 0x8100.513 ] In(pop-swap 0x8100.530) Out(swap-push 0x8100.512 0x8100.513)" & vbCrLf & "Encapsulation : VLAN-CCC" & vbCrLf & "Input packets : 0 " & vbCrLf & "Output packets: 0 Protocol ccc, MTU: 1522 Flags: Is-Primary "
        ElseIf parameters(0) = "so" Then
            ret_str = "Physical interface:" & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "  Interface index: xxx, SNMP ifIndex: xx" & vbCrLf & "  Link-level type: PPP, MTU: 4474, Clocking: Internal, SDH mode, Speed: " & speedofinterface & "," & vbCrLf & "  Loopback: None, FCS: 16, Payload scrambler: Enabled" & vbCrLf & "  Device flags   : Present Running" & vbCrLf & "  Interface flags: Point-To-Point " & vbCrLf & "  Logical interface " & command & ".0 (Index xx) (SNMP ifIndex xx)  Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & "    Protocol inet, MTU: 4470" & vbCrLf & "      Destination: " & temp_var3 & ", Local: " & temp_var & ", Broadcast: 10.0.12.3" & vbCrLf & "    Protocol iso, MTU: 4470" & vbCrLf & Space(6) & "Flags: Protocol-Down" & vbCrLf & "    Protocol mpls, MTU: 4458" & vbCrLf & Space(6) & "Flags: Protocol-Down, Is-Primary" & vbCrLf & vbCrLf & "Output omitted for brevity"
        ElseIf parameters(0) = "se" Then
            ret_str = "Physical interface: " & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "  Interface index: 144, SNMP ifIndex: 41  Type: Serial, Link-level type: PPP, MTU: 1504, Maximum speed: " & speedofinterface & vbCrLf & "  Device flags   : Present Running" & vbCrLf & "  Interface flags: Point-To-Point Internal: 0x4000" & vbCrLf & "  Link flags     : Keepalives" & vbCrLf & "  Logical interface " & command & ".0 (Index 71) (SNMP ifIndex 45) " & vbCrLf & "    Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & "    Protocol inet, MTU: 1500" & vbCrLf & "        Destination: " & temp_var3 & ", Local: " & temp_var & ", Broadcast: 12.0.0.3" & vbCrLf & vbCrLf & "Output omitted for brevity"
        ElseIf parameters(0) = "t1" Then
            ret_str = "Physical interface:" & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "  Interface index: 149, SNMP ifIndex: 45" & vbCrLf & "  Link-level type: PPP, MTU: 1504, Clocking: Internal, Speed: T1," & vbCrLf & "  Loopback: None, FCS: 16, Framing: ESF" & vbCrLf & "  Device flags   : Present Running  Interface flags: Point-To-Point " & vbCrLf & "  Logical interface " & command & ".0 (Index 66) (SNMP ifIndex 51)" & vbCrLf & "    Flags: Hardware-Down Point-To-Point SNMP-Traps Encapsulation: PPP" & vbCrLf & "  Protocol inet, MTU: 1500" & vbCrLf & "    Destination: " & temp_var3 & ", Local: " & temp_var & ", Broadcast: 1.1.1.255" & vbCrLf & vbCrLf & "Output omitted for brevity"
        ElseIf parameters(0) = "e1" Then
            ret_str = "Physical interface:" & command & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "  Interface index: 146, SNMP ifIndex: 37" & vbCrLf & "  Link-level type: Frame-Relay, MTU: 1504, Clocking: Internal, Speed: E1," & vbCrLf & "  Loopback: None, FCS: 16, Framing: G704" & vbCrLf & "  Device flags   : Present Running" & vbCrLf & "  Interface flags: Link-Layer-Down Point-To-Point SNMP-Traps 16384" & vbCrLf & "  Logical interface " & command & ".0 (Index 72) (SNMP ifIndex 32) " & vbCrLf & "  Protocol inet, MTU: 1500" & vbCrLf & "    Destination: " & temp_var3 & ", Local: " & temp_var & ", Broadcast: 10.1.3.255" & vbCrLf & vbCrLf & "Output omitted for brevity"

        End If
        functoret_interfaces_det = ret_str

    End Function
    ''' <summary>
    ''' Returns PIC slot details for only one model name. The function takes no slot argument, so
    ''' the fixed text always describes slot 1, PIC 3 and two ports. If the device has no model row,
    ''' the model stays empty and the reply is empty, because this function sets no default model.
    ''' </summary>
    Private Function functoret_chassis_picslotdet() As String
        Dim ret_str As String
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim modelname As String
        ret_str = ""
        modelname = ""
        ' The device-to-model query is the same one used by the other chassis functions.
        dbcommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        If dbreader.HasRows Then
            dbreader.Read()
            modelname = dbreader.Item(2)
        End If
        dbreader.Close()
        If modelname = "M7i" Then
            ret_str = vbCrLf & "PIC fpc slot 1 pic slot 3 information:" & vbCrLf & "Type                2x FE, 1000 BASE" & vbCrLf & "ASIC type           QGE FPGA" & vbCrLf & "State               Online" & vbCrLf & "PIC version         NA" & vbCrLf & "Uptime              12 hours, 11 minutes, 39 seconds" & vbCrLf & vbCrLf & "PIC Port Information:" & vbCrLf & "Port        Cable             SFP               SFP Vendor" & vbCrLf & "Number      Type              Vendor Name       Part Number" & vbCrLf & "0" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown" & vbCrLf & "1" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown"

        End If

        functoret_chassis_picslotdet = ret_str
    End Function
    ''' <summary>
    ''' Returns the hardware inventory table for the device's model. Two model names have a
    ''' template, and any other model yields an empty string.
    ''' </summary>
    Private Function functoret_chassishardware() As String
        Dim ret_str As String
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim modelname As String
        ret_str = ""
        modelname = ""
        dbcommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        If dbreader.HasRows Then
            dbreader.Read()
            modelname = dbreader.Item(2)
        Else
            ' A device with no model row is treated as the model tested in the second branch
            ' below, so it still gets that inventory.
            modelname = "M10i"
        End If
        dbreader.Close()
        ' Model names are compared exactly under the default binary comparison, so a stored name
        ' with different case or spacing gets no inventory.
        If modelname = "J6350" Then
            ret_str = vbCrLf & "Hardware inventory:" & vbCrLf & "Item                     Version  Part number  Serial number         Description" & vbCrLf & "Chassis                  " & Space(22) & "JN1090E07ADB          JSR6350" & vbCrLf & "Midplane                 REV 03   710-014593   NP1265                " & vbCrLf & "System IO                REV 01   710-016210   NN9950                JX350 System IO " & vbCrLf & "Crypto Module            " & Space(44) & "Crypto Acceleration" & vbCrLf & "Routing Engine           REV 08   710-015273   NM6509                RE-J6350-3400" & vbCrLf & " ad0 248 MB  256MB CKS   " & Space(22) & "00102006C24A00000039  Compact" & vbCrLf & "Flash" & vbCrLf & "FPC0" & Space(65) & "FPC" & vbCrLf & "   PIC 0                 " & Space(44) & " 4x GE Base PIC" & vbCrLf & "FPC 1                    " & Space(44) & "FPC" & vbCrLf & "   PIC 0                  " & Space(44) & " 2x T1" & vbCrLf & "FPC 3                    " & Space(44) & "FPC" & vbCrLf & "   PIC 0                  " & Space(44) & " 2x E1" & vbCrLf & "FPC 6" & Space(64) & "FPC" & vbCrLf & "   PIC 0" & Space(61) & " 4x FE" & vbCrLf & "Power Supply 0"
        ElseIf modelname = "M10i" Then
            ' Space calls keep the columns aligned. Space(18 - Len("Chassis")) pads the item to 18
            ' characters, the header's "Version  " and "Part number    " add 9 and 15 more, and 18
            ' plus 24 spaces therefore starts the serial number at column 42, under its heading.
            ret_str = vbCrLf & "Hardware inventory:" & vbCrLf & "Item              Version  Part number    Serial number   Description" & vbCrLf & "Chassis" & Space(18 - Len("Chassis")) & Space(24) & "19152           M10i" & vbCrLf & "Midplane" & vbCrLf & "Power Supply 0" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10738         DC" & vbCrLf & "Power Supply 1" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10745         DC" & vbCrLf & "HCM slot 0" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0374" & vbCrLf & "HCM slot 1" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0364" & vbCrLf & "Routing Engine 0  REV 01   740-008846" & Space(5) & "1000413124      RE-5.0" & vbCrLf & "Routing Engine 1  REV 01   740-008846" & Space(5) & "1000413128      RE-5.0" & vbCrLf & "CFEB slot 0" & Space(7) & "REV 05   710-008599" & Space(5) & "CA0153          Internet Processor IIv1" & vbCrLf & "CFEB slot 1       N/A      N/A            N/A             backup" & vbCrLf & "FPC 0" & Space(53) & "E-FPC" & vbCrLf & "  PIC 0" & Space(11) & "REV 03   750-005726" & Space(5) & "HK8844" & Space(10) & "1x OC-12 ATM-II, MM" & vbCrLf & "  PIC 1" & Space(11) & "REV 03   750-000611" & Space(5) & "AB8861          4x OC-3 SONET, MM" & vbCrLf & "  PIC 2" & Space(11) & "REV 02   750-002987" & Space(5) & "HB3841" & Space(10) & "1x OC-12 SONET, SMIR" & vbCrLf & "  PIC 3" & Space(11) & "REV 02   750-003037" & Space(5) & "HD4550" & Space(10) & "4x T1, RJ48" & vbCrLf & "FPC 1" & Space(53) & "E-FPC" & vbCrLf & "  PIC 0" & Space(11) & "REV 04   750-003343" & Space(5) & "HA7349" & Space(10) & "4x T3 ATM" & vbCrLf & "  PIC 1" & Space(11) & "REV 04   750-003036" & Space(5) & "HD0124" & Space(10) & "4x E1, RJ48" & vbCrLf & "  PIC 2" & Space(11) & "REV 01   750-002982" & Space(5) & "HC7606" & Space(10) & "1x Tunnel" & vbCrLf & "  PIC 3" & Space(11) & "REV 05   750-003845" & Space(5) & "HF7007" & Space(10) & "1x 800M Crypto"
        End If

        functoret_chassishardware = ret_str
    End Function
    ''' <summary>
    ''' Returns the environment status table for the device's model. When the device has no model
    ''' row, it uses the same default model as the hardware inventory. Two model names share the
    ''' short template, and any model other than the three tested gives an empty string.
    ''' </summary>
    Private Function functoret_chassisenvdet() As String
        Dim ret_str As String
        Dim modelname As String
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        ret_str = ""
        dbcommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        If dbreader.HasRows Then
            dbreader.Read()
            modelname = dbreader.Item(2)
        Else
            modelname = "M10i"
        End If
        dbreader.Close()
        If modelname = "J2320" Or modelname = "J2350" Then
            ret_str = vbCrLf & "Class    Item              Status  Measurement" & vbCrLf & "Temp     Routing Engine    OK      40 degrees C / 104 degrees F" & vbCrLf & "Fan      Fan               OK      "
        ElseIf modelname = "M10i" Then
            ' Continuation rows are indented by the width of "Power    ", which is 9 characters
            ' and equals the Space(9) used for the temperature and fan rows, so every item name
            ' lines up in one column.
            ret_str = vbCrLf & "Class    Item                   Status  Measurement" & vbCrLf & "Power    Power Supply 0         OK      " & vbCrLf & Space(Len("Power    ")) & "Power Supply 1         OK      " & vbCrLf & Space(Len("Power    ")) & "Power Supply 2         Absent   " & vbCrLf & Space(Len("Power    ")) & "Power Supply 3         Absent   " & vbCrLf & "Temp     Intake                 OK      26 degrees C / 78 degrees F" & vbCrLf & Space(9) & "FPC 0                  OK      27 degrees C / 80 degrees F" & vbCrLf & Space(9) & "FPC 1                  OK      28 degrees C / 82 degrees F" & vbCrLf & Space(9) & "Lower Power Supplies   OK      29 degrees C / 84 degrees F" & vbCrLf & Space(9) & "Upper Power Supplies   OK      28 degrees C / 82 degrees F" & vbCrLf & Space(9) & "CFEB Intake            OK      27 degrees C / 80 degrees F" & vbCrLf & Space(9) & "CFEB Exhaust           OK      36 degrees C / 96 degrees F" & vbCrLf & Space(9) & "Routing Engine 0       OK      31 degrees C / 87 degrees F" & vbCrLf & Space(9) & "Routing Engine 1       OK      27 degrees C / 80 degrees F" & vbCrLf & "Fans     Fan Tray 0 Fan 1       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 2       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 3       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 4       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 5       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 6       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 7       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 0 Fan 8       OK      Spinning at normal speed" & vbCrLf & Space(9) & "Fan Tray 1 Fan 1       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 2       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 3       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 4       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 5       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 6       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 7       Absent   " & vbCrLf & Space(9) & "Fan Tray 1 Fan 8       Absent   "
        End If
        functoret_chassisenvdet = ret_str
    End Function
    ''' <summary>
    ''' Builds an uptime-style header followed by one row for each login record of the current
    ''' device. The count query and the row query use the same join and device filter, so the
    ''' header's user count comes from the same set of records that are listed below.
    ''' </summary>
    Private Function functoret_system_usersdet() As String
        Dim temp_var1 As String
        Dim temp_var2 As String
        Dim temp_var3 As String
        Dim num_users As Integer
        Dim temp_var4 As Integer
        Dim ret_str As String = ""
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        dbcommand = New OleDbCommand("select count(user_name) from userlogin_info inner join dev_names on dev_names.dev_num=userlogin_info.ref where dev_names.dev_name =?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        ' A COUNT query without grouping always returns exactly one row, so Read is called without
        ' checking. A device with no logins gives 0.
        dbreader.Read()
        num_users = dbreader.Item(0)
        dbreader.Close()
        ' The current local time is turned into text with the current culture's date format. The
        ' load averages are fixed text.
        ret_str = System.DateTime.Now & " up, " & num_users & " users, load averages: 0.07, 0.02, 0.01 " & vbCrLf & "USER      TTY FROM          LOGIN@         IDLE    WHAT"
        dbcommand = New OleDbCommand("select userlogin_info.user_name,userlogin_info.time_info,userlogin_info.tty_from,dev_names.dev_num  from userlogin_info inner join dev_names on dev_names.dev_num = userlogin_info.ref where dev_names.dev_name=?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        ' Each row prints the user name, then the source (third column), then the login time
        ' (second column), matching the header's USER, FROM and LOGIN@ order. A fixed idle mark
        ' and the command "cli" follow.
        While dbreader.Read
            temp_var1 = dbreader.Item(0)
            temp_var2 = dbreader.Item(1)
            temp_var3 = dbreader.Item(2)
            temp_var4 = dbreader.Item(3)
            ' Fields are padded to widths 10, 18 and 15; for example, "root" gets 6 spaces. A
            ' longer user name or source gets no padding.
            ret_str = ret_str & vbCrLf & temp_var1 & Space(Math.Max(0, 10 - Len(temp_var1))) & temp_var3 & Space(Math.Max(0, 18 - Len(temp_var3))) & temp_var2 & Space(15 - Len(temp_var2)) & " -      cli"
        End While
        dbreader.Close()
        functoret_system_usersdet = ret_str
    End Function
    ''' <summary>
    ''' Lists every interface of the current device in the order the reader returns them, with two
    ''' lines per interface. Each name gets a speed from fndspeedofinterfacetype and a type label
    ''' from its prefix. Every entry shares the same fixed link-level text, and only the name,
    ''' status, label and speed change.
    ''' </summary>
    Private Function functoret_interfacebrief_det() As String
        Dim temp_var As String
        Dim temp_var1 As String = ""
        Dim temp_var2 As String = ""
        Dim parameters() As String
        Dim temp_var3 As String = ""
        Dim speedofinterface As String
        Dim dbcommand As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim ret_str As String = ""
        dbcommand = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", Connection)
        dbcommand.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dbreader = dbcommand.ExecuteReader
        While dbreader.Read
            temp_var = dbreader.Item(0)
            ' The type label is cleared for each row, so an unrecognised prefix prints an empty
            ' label instead of the previous row's label.
            temp_var3 = ""
            ' The configuration file is opened and scanned once for each listed interface.
            speedofinterface = fndspeedofinterfacetype(temp_var)
            If Not speedofinterface = "unassigned" Then
                speedofinterface = speedofinterface & "bps"
            End If
            parameters = Split(temp_var, "-")
            If UBound(parameters) > 0 Then
                parameters(0) = Trim(parameters(0))
                If parameters(0) = "so" Then
                    temp_var3 = "SONET"
                    ' SONET speeds drop the "bps" that was just added: "155m" becomes "155mbps"
                    ' and then "155m" again, matching the detailed view.
                    If Not speedofinterface = "unassigned" Then speedofinterface = Left(speedofinterface, Len(speedofinterface) - 3)
                ElseIf parameters(0) = "se" Then
                    temp_var3 = "SERIAL"
                ElseIf parameters(0) = "t1" Then
                    temp_var3 = "T1"
                    ' T1 and E1 rows replace the configured speed with the line type name.
                    speedofinterface = "T1"
                ElseIf parameters(0) = "e1" Then
                    temp_var3 = "E1"
                    speedofinterface = "E1"
                ElseIf parameters(0) = "t3" Then
                    temp_var3 = "T3"
                ElseIf parameters(0) = "fe" Then
                    temp_var3 = "FAST ETHERNET"
                ElseIf parameters(0) = "ge" Then
                    temp_var3 = "GIGABIT ETHERNET"
                End If
            ElseIf temp_var = "Ethernet0" Then
                temp_var3 = "ETHERNET"
            End If
            ' temp_var1 and temp_var2 are not reset per row, so a status that is neither True nor
            ' False repeats the previous row's status text.
            If dbreader.Item(1) = True Then
                temp_var1 = "Enabled"
                temp_var2 = "up"
            ElseIf dbreader.Item(1) = False Then
                temp_var1 = "Disabled"
                temp_var2 = "down"
            End If
            ' Every entry starts with a blank line, so the whole result begins with two line
            ' breaks.
            ret_str = ret_str & vbCrLf & vbCrLf & "Physical interface: " & temp_var & ", " & temp_var1 & ", Physical link is " & temp_var2 & vbCrLf & "Link-level type: PPP, MTU: 4474, Clocking: Internal, " & temp_var3 & " mode, Speed: " & speedofinterface
        End While
        dbreader.Close()
        functoret_interfacebrief_det = ret_str

    End Function
    ''' <summary>
    ''' Finds the configured speed of one interface of the current device by reading the
    ''' configuration buffer file line by line. It looks for the exact line "Begin " plus the device
    ''' name, then for a line with ten spaces, "Begin " and the interface name, and then takes the
    ''' first later line that contains "speed".
    ''' </summary>
    Private Function fndspeedofinterfacetype(ByVal interfacetype As String) As String
        Dim Line1 As String
        Dim FileNum As Integer
        Dim inbuf As String
        Dim speedof As String = ""
        ' FreeFile returns a file number that is not in use, so this open does not collide with
        ' other files opened through the same numbered-file functions.
        FileNum = FreeFile ' Get unused file number.
        'open the configuration buffer file for input

        Dim juniperconfig As String = App_path & "\jconfig_buf.jcf"
        ' Open file.
        FileOpen(FileNum, juniperconfig, OpenMode.Input)
        ' Loop until end of file.

        Do Until EOF(FileNum)
            ' Lines before the device's header are read and skipped.
            Line1 = LineInput(FileNum)
            ' Check if the section of the current device starts here
            If Line1 = "Begin " & system_device Then
                ' inbuf holds the device name until a speed line is found. Clearing it afterwards
                ' stops later interface headers from matching, so only the first match counts.
                inbuf = system_device
                ' This loop reads to the end of the file, past the device's own section, so the
                ' outer loop ends as soon as it finishes.
                Do While Not EOF(FileNum)
                    Line1 = LineInput(FileNum)
                    ' The whole line is compared, so the header needs exactly ten leading spaces
                    ' and the exact interface name. A header for "fe-0/0/10" does not match a
                    ' request for "fe-0/0/1".
                    If Line1 = "          Begin " & interfacetype And inbuf = system_device Then
                        Do While Not EOF(FileNum)
                            Line1 = LineInput(FileNum)
                            ' The comparison is binary, so only lower-case "speed" matches. The
                            ' search is not limited to this interface's own block.
                            If InStr(Line1, "speed") > 0 Then
                                speedof = Line1
                                inbuf = ""
                                Exit Do
                            End If
                        Loop
                    End If



                Loop

            Else

                ' Continue Do starts the next read, which is what the loop would do anyway.
                Continue Do
            End If
        Loop
        FileClose(FileNum) ' Close file.
        ' This drops the first 23 characters of the matched line, and Trim then removes the spaces
        ' left around the value. For example, 23 prefix characters followed by " 100m" yield
        ' "100m". A shorter line, or none, gives an empty speed.
        If Len(speedof) >= 23 Then speedof = Right(speedof, Len(speedof) - 23) Else speedof = ""
        speedof = Trim(speedof)

        fndspeedofinterfacetype = speedof


    End Function

End Module
