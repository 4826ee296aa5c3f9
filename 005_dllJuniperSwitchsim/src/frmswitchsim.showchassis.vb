Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits Form
#Region "JUNIPER COMMANDS' FUNCTIONS"
    'SHOW CHASSIS COMMANDS' FUNCTIONS
    Private Function functoret_chassis_picslotdet() As String
        'to show the command
        Dim strpic As String = ""
        ' modelname starts empty, and no model string compared below is empty, so a device without
        ' a model row falls through every model test and produces no listing.
        Dim modelname As String = ""
        Dim cmddevm As OleDbCommand
        ' Reads the model name (third column) of the selected device. With no matching row,
        ' modelname stays "" and the function returns "".
        cmddevm = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name = ?", con)
        ' OleDb binds parameters by position, so the "?" name passed here is never matched against
        ' anything. The single placeholder in the query takes the value of system_device.
        cmddevm.Parameters.AddWithValue("?", system_device)
        Dim drdevm As OleDbDataReader
        drdevm = cmddevm.ExecuteReader()
        ' HasRows guards the Read. If the join returns several rows for the device, only the first
        ' model name is used.
        If drdevm.HasRows = True Then
            drdevm.Read()
            ' Column 2 is devmodel_name. The join pairs devmodel_info.devmodel_id with
            ' dev_names.dev_num, so model rows are keyed by device number rather than by a
            ' separate model key.
            modelname = drdevm(2)
        End If
        ' The reader is closed before any text is built, and nothing after this point reads from
        ' it.
        drdevm.Close()
        ' Only the M7i has this PIC listing. Every other model, or an unknown device, gets an
        ' empty string.
        If modelname = "M7i" Then
            ' Only the model test draws on the database; every line of this PIC listing is fixed
            ' text. "Port" plus 8 spaces makes the first column 12 wide, so "0" followed by
            ' Space(11) lines the port numbers up under it.
            strpic = vbCrLf & "PIC fpc slot 1 pic slot 3 information:" & vbCrLf & _
            "Type                2x FE, 1000 BASE" & vbCrLf & _
            "ASIC type           QGE FPGA" & vbCrLf & _
            "State               Online" & vbCrLf & _
            "PIC version         NA" & vbCrLf & _
            "Uptime              12 hours, 11 minutes, 39 seconds" & vbCrLf & vbCrLf & _
            "PIC Port Information:" & vbCrLf & _
            "Port        Cable             SFP               SFP Vendor" & vbCrLf & _
            "Number      Type              Vendor Name       Part Number" & vbCrLf & _
            "0" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown" & vbCrLf & _
            "1" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown"
        End If
        ' This is empty for every model other than the one tested above, so callers receive ""
        ' rather than a message.
        functoret_chassis_picslotdet = strpic
    End Function
    ''' <summary>
    ''' Returns a fixed hardware inventory chosen by the device's model name. Apart from that name,
    ''' nothing in the text comes from the database.
    ''' </summary>
    Private Function functoret_chassishardware() As String
        'to show the command
        Dim strha As String = ""
        Dim modelname As String = ""
        Dim cmddevm As OleDbCommand
        ' Same model lookup as the PIC-slot listing, except that an unknown device falls back to
        ' the M10i listing.
        cmddevm = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name = ?", con)
        ' This uses the same single positional parameter and the same join on device number as the
        ' PIC-slot lookup, so both commands agree on which model a device has.
        cmddevm.Parameters.AddWithValue("?", system_device)
        Dim drdevm As OleDbDataReader
        drdevm = cmddevm.ExecuteReader()
        If drdevm.HasRows = True Then
            drdevm.Read()
            ' Only the first row's model name is kept, even if the device has more than one model
            ' row.
            modelname = drdevm(2)
        Else
            ' A device with no model row is shown as an M10i rather than getting empty output.
            modelname = "M10i"
        End If
        drdevm.Close()
        ' Only J6350 and M10i have a listing. Any other model returns "".
        If modelname = "J6350" Then
            ' Space(22) skips the Version and Part number columns, because "REV 03   " is 9
            ' characters and "710-014593   " is 13. Space(44) skips the Serial number column as
            ' well, so the description lines up with the rows that have a serial.
            strha = vbCrLf & "Hardware inventory:" & vbCrLf & _
            "Item                     Version  Part number  Serial number         Description" & vbCrLf & _
            "Chassis                  " & Space(22) & "JN1090E07ADB          JSR6350" & vbCrLf & _
            "Midplane                 REV 03   710-014593   NP1265                " & vbCrLf & _
            "System IO                REV 01   710-016210   NN9950                JX350 System IO " & vbCrLf & _
            "Crypto Module            " & Space(44) & "Crypto Acceleration" & vbCrLf & _
            "Routing Engine           REV 08   710-015273   NM6509                RE-J6350-3400" & vbCrLf & _
            " ad0 248 MB  256MB CKS   " & Space(22) & "00102006C24A00000039  Compact" & vbCrLf & _
            "Flash" & vbCrLf & _
            "FPC0" & Space(65) & "FPC" & vbCrLf & _
            "   PIC 0                 " & Space(44) & " 4x GE Base PIC" & vbCrLf & _
            "FPC 1                    " & Space(44) & "FPC" & vbCrLf & _
            "   PIC 0                  " & Space(44) & " 2x T1" & vbCrLf & _
            "FPC 3                    " & Space(44) & "FPC" & vbCrLf & _
            "   PIC 0                  " & Space(44) & " 2x E1" & vbCrLf & _
            "FPC 6" & Space(64) & "FPC" & vbCrLf & _
            "   PIC 0" & Space(61) & " 4x FE" & vbCrLf & _
            "Power Supply 0"

        ElseIf modelname = "M10i" Then
            ' "Chassis" is padded to 18, the width of "Item" plus its 14 spaces. Space(24) then
            ' spans "Version  " (9) and "Part number    " (15). In "FPC 0", 5 characters plus
            ' Space(53) reach column 58, where the Description column starts.
            strha = vbCrLf & "Hardware inventory:" & vbCrLf & "Item              Version  Part number    Serial number   Description" & vbCrLf & _
                    "Chassis" & Space((18 - Len("Chassis"))) & Space(24) & "19152           M10i" & vbCrLf & _
                    "Midplane" & vbCrLf & _
                    "Power Supply 0" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10738         DC" & vbCrLf & _
                    "Power Supply 1" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10745         DC" & vbCrLf & _
                    "HCM slot 0" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0374" & vbCrLf & _
                    "HCM slot 1" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0364" & vbCrLf & _
                    "Routing Engine 0  REV 01   740-008846" & Space(5) & "1000413124      RE-5.0" & vbCrLf & _
                    "Routing Engine 1  REV 01   740-008846" & Space(5) & "1000413128      RE-5.0" & vbCrLf & _
                    "CFEB slot 0" & Space(7) & "REV 05   710-008599" & Space(5) & "CA0153          Internet Processor IIv1" & vbCrLf & _
                    "CFEB slot 1       N/A      N/A            N/A             backup" & vbCrLf & _
                    "FPC 0" & Space(53) & "E-FPC" & vbCrLf & _
                    "  PIC 0" & Space(11) & "REV 03   750-005726" & Space(5) & "HK8844" & Space(10) & "1x OC-12 ATM-II, MM" & vbCrLf & _
                    "  PIC 1" & Space(11) & "REV 03   750-000611" & Space(5) & "AB8861          4x OC-3 SONET, MM" & vbCrLf & _
                    "  PIC 2" & Space(11) & "REV 02   750-002987" & Space(5) & "HB3841" & Space(10) & "1x OC-12 SONET, SMIR" & vbCrLf & _
                    "  PIC 3" & Space(11) & "REV 02   750-003037" & Space(5) & "HD4550" & Space(10) & "4x T1, RJ48" & vbCrLf & _
                    "FPC 1" & Space(53) & "E-FPC" & vbCrLf & _
                    "  PIC 0" & Space(11) & "REV 04   750-003343" & Space(5) & "HA7349" & Space(10) & "4x T3 ATM" & vbCrLf & _
                    "  PIC 1" & Space(11) & "REV 04   750-003036" & Space(5) & "HD0124" & Space(10) & "4x E1, RJ48" & vbCrLf & _
                    "  PIC 2" & Space(11) & "REV 01   750-002982" & Space(5) & "HC7606" & Space(10) & "1x Tunnel" & vbCrLf & _
                    "  PIC 3" & Space(11) & "REV 05   750-003845" & Space(5) & "HF7007" & Space(10) & "1x 800M Crypto"
        End If
        ' A model matching neither test leaves strha as "", so the command prints nothing for that
        ' device.
        functoret_chassishardware = strha
    End Function
    ''' <summary>
    ''' Returns a fixed environment table chosen by model name. The temperatures, fan states and
    ''' power-supply states are literals and are never read from the device data.
    ''' </summary>
    Private Function functoret_chassisenvdet() As String
        'to show the command
        Dim strenv As String = ""
        Dim modelname As String = ""
        Dim cmddevm As OleDbCommand
        ' This is the same model lookup as the hardware listing, so both commands fall back to the
        ' same model when the device has no row.
        cmddevm = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name = ?", con)
        cmddevm.Parameters.AddWithValue("?", system_device)
        Dim drdevm As OleDbDataReader
        drdevm = cmddevm.ExecuteReader()
        If drdevm.HasRows = True Then
            drdevm.Read()
            modelname = drdevm(2)
        Else
            ' An unknown device falls back to the M10i environment listing, matching the hardware
            ' command.
            modelname = "M10i"
        End If
        drdevm.Close()
        ' Only J2320, J2350 and M10i have an environment listing. Other models return "".
        If modelname = "J2320" Or modelname = "J2350" Then
            ' The two-model branch stops after "Fan OK" and its trailing spaces, so its fan row
            ' has no measurement text.
            strenv = vbCrLf & "Class    Item              Status  Measurement" & vbCrLf & _
                     "Temp     Routing Engine    OK      40 degrees C / 104 degrees F" & vbCrLf & _
                     "Fan      Fan               OK      "
        ElseIf modelname = "M10i" Then
            ' Space(Len("Power    ")) gives 9 spaces, the same width as the Space(9) used on the
            ' Temp and Fans rows. Continuation rows therefore sit under the Item column.
            strenv = vbCrLf & "Class    Item                   Status  Measurement" & vbCrLf & _
                    "Power    Power Supply 0         OK      " & vbCrLf & _
                    Space(Len("Power    ")) & "Power Supply 1         OK      " & vbCrLf & _
                    Space(Len("Power    ")) & "Power Supply 2         Absent   " & vbCrLf & _
                    Space(Len("Power    ")) & "Power Supply 3         Absent   " & vbCrLf & _
                    "Temp     Intake                 OK      26 degrees C / 78 degrees F" & vbCrLf & _
                    Space(9) & "FPC 0                  OK      27 degrees C / 80 degrees F" & vbCrLf & _
                    Space(9) & "FPC 1                  OK      28 degrees C / 82 degrees F" & vbCrLf & _
                    Space(9) & "Lower Power Supplies   OK      29 degrees C / 84 degrees F" & vbCrLf & _
                    Space(9) & "Upper Power Supplies   OK      28 degrees C / 82 degrees F" & vbCrLf & _
                    Space(9) & "CFEB Intake            OK      27 degrees C / 80 degrees F" & vbCrLf & _
                    Space(9) & "CFEB Exhaust           OK      36 degrees C / 96 degrees F" & vbCrLf & _
                    Space(9) & "Routing Engine 0       OK      31 degrees C / 87 degrees F" & vbCrLf & _
                    Space(9) & "Routing Engine 1       OK      27 degrees C / 80 degrees F" & vbCrLf & _
                    "Fans     Fan Tray 0 Fan 1       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 2       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 3       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 4       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 5       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 6       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 7       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 0 Fan 8       OK      Spinning at normal speed" & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 1       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 2       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 3       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 4       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 5       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 6       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 7       Absent   " & vbCrLf & _
                    Space(9) & "Fan Tray 1 Fan 8       Absent   "
        End If
        ' Returns "" for models other than the three listed, and for any model string that differs
        ' in case or spacing.
        functoret_chassisenvdet = strenv
    End Function
    'SHOW SYSTEM COMMANDS' FUNCTIONS
    Private Function functoret_system_usersdet() As String
        'to show the command
        Dim strus As String = ""

        ' The header's user total comes from its own count query, while the rows come from the
        ' select that follows. Both queries share the same join and device filter, so the two
        ' should agree.
        Dim cmdcountruserslogininfo As OleDbCommand
        ' The count query runs first because the header line with the user total comes before the
        ' per-user rows. COUNT always returns one row, so Read needs no check.
        cmdcountruserslogininfo = New OleDbCommand("select count(user_name) from userlogin_info inner join dev_names on dev_names.dev_num=userlogin_info.ref where dev_names.dev_name = ?", con)
        cmdcountruserslogininfo.Parameters.AddWithValue("?", system_device)
        Dim drcountruserslogininfo As OleDbDataReader
        drcountruserslogininfo = cmdcountruserslogininfo.ExecuteReader()
        Dim usercount As Integer
        drcountruserslogininfo.Read()
        usercount = drcountruserslogininfo(0)
        drcountruserslogininfo.Close()
        ' Date.Now is turned into text using the current culture's default date and time format.
        ' The load averages are fixed numbers.
        strus = Date.Now & " up, " & usercount & " users, load averages: 0.07, 0.02, 0.01 " & vbCrLf & _
        "USER      TTY FROM          LOGIN@         IDLE    WHAT"
        Dim cmdruserslogininfo As OleDbCommand
        ' The query has no ORDER BY, so the users appear in whatever order the provider returns
        ' the rows.
        cmdruserslogininfo = New OleDbCommand("select userlogin_info.user_name,userlogin_info.time_info,userlogin_info.tty_from,dev_names.dev_num  from userlogin_info inner join dev_names on dev_names.dev_num = userlogin_info.ref where dev_names.dev_name = ?", con)
        cmdruserslogininfo.Parameters.AddWithValue("?", system_device)
        Dim drruserslogininfo As OleDbDataReader
        drruserslogininfo = cmdruserslogininfo.ExecuteReader()
        Dim username, logintimeinfo, logintty As String
        Dim devnumid As Integer
        While drruserslogininfo.Read()
            username = drruserslogininfo(0)
            logintimeinfo = drruserslogininfo(1)
            logintty = drruserslogininfo(2)
            devnumid = drruserslogininfo(3)
            ' Math.Max stops the name and tty padding from going negative, so a long value simply
            ' pushes later columns right. The login time has no such guard and must be at most 15
            ' characters. For example, "root" gets 6 spaces to fill its 10-wide column.
            strus = strus & vbCrLf & _
           username & Space(Math.Max(0, 10 - Len(username))) & logintty & Space(Math.Max(0, 18 - Len(logintty))) & logintimeinfo & Space(15 - Len(logintimeinfo)) & " -      cli"
        End While
        drruserslogininfo.Close()
        functoret_system_usersdet = strus
    End Function
    'SHOW INTERFACE COMMANDS' FUNCTIONS
    Private Function functoret_interfacebrief_det() As String
        'to show the command
        Dim intstat As String = ""
        Dim linkstat As String = ""
        Dim interfacesplit() As String
        Dim interfacetype As String = ""
        Dim intfacebrief_chck As String = ""
        Dim cmdsib As OleDbCommand
        ' Every interface row of the device is listed, with no filter on status or address, so
        ' interfaces stored as unassigned appear too.
        cmdsib = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name = ?", con)
        cmdsib.Parameters.AddWithValue("?", system_device)
        Dim drsib As OleDbDataReader
        drsib = cmdsib.ExecuteReader()
        Dim phyinterface, speedinterface As String
        While drsib.Read()
            phyinterface = drsib(0)
            ' Clearing the type on each row means a prefix not handled below prints an empty type
            ' instead of the previous interface's type.
            interfacetype = ""
            ' The speed comes from the saved configuration file, which is reopened and scanned for
            ' every interface row.
            speedinterface = fndspeedofinterfacetype(phyinterface)
            ' "unassigned" means no speed is set and is shown as it stands. Any other value gets
            ' "bps" appended, e.g. "100m" becomes "100mbps".
            If (speedinterface <> "unassigned") Then speedinterface = speedinterface & "bps"
            ' The type comes from the text before the first "-", e.g. "so-0/0/0" gives "so". Names
            ' without a "-" are only typed when they are exactly "Ethernet0".
            interfacesplit = Split(phyinterface, "-")
            ' A UBound above 0 means the name held at least one "-". Only the first piece, the
            ' prefix, is tested.
            If UBound(interfacesplit) > 0 Then
                ' Trim lets a prefix with surrounding spaces, such as " ge", still match.
                interfacesplit(0) = Trim(interfacesplit(0))
                If interfacesplit(0) = "so" Then
                    interfacetype = "SONET"
                    ' SONET speeds drop the 3 characters just appended, so "155m" becomes
                    ' "155mbps" and then "155m" again.
                    If speedinterface <> "unassigned" Then speedinterface = Strings.Left(speedinterface, Len(speedinterface) - 3)
                ElseIf interfacesplit(0) = "se" Then
                    interfacetype = "SERIAL"
                ElseIf interfacesplit(0) = "t1" Then
                    interfacetype = "T1"
                    ' T1 and E1 show the line type in place of a rate, overriding the speed read
                    ' from the file.
                    speedinterface = "T1"
                ElseIf interfacesplit(0) = "e1" Then
                    interfacetype = "E1"
                    speedinterface = "E1"
                ElseIf interfacesplit(0) = "t3" Then
                    ' The T3, FE and GE branches keep the file's speed with "bps" appended, while
                    ' SERIAL keeps it as it is.
                    interfacetype = "T3"
                ElseIf interfacesplit(0) = "fe" Then
                    interfacetype = "FAST ETHERNET"
                ElseIf interfacesplit(0) = "ge" Then
                    interfacetype = "GIGABIT ETHERNET"
                End If
            ElseIf phyinterface = "Ethernet0" Then
                interfacetype = "ETHERNET"
            End If
            ' int_status is read as a Boolean. True gives Enabled/up and False gives
            ' Disabled/down, so the admin and link words always agree.
            If drsib(1) = True Then
                intstat = "Enabled"
                linkstat = "up"
            ElseIf drsib(1) = False Then
                intstat = "Disabled"
                linkstat = "down"
            End If
            ' Each block starts with two line breaks, so a non-empty result begins with blank
            ' lines. The link-level type, MTU and clocking are fixed text, and only the name,
            ' status, type and speed vary.
            intfacebrief_chck = intfacebrief_chck & vbCrLf & vbCrLf & "Physical interface: " & phyinterface & ", " & intstat & ", " _
                    & "Physical link is " & linkstat & vbCrLf & _
                     "Link-level type: PPP, MTU: 4474, Clocking: Internal, " & interfacetype & " mode, Speed: " & speedinterface
        End While
        drsib.Close()
        ' With no interface rows the result is "", with no header line.
        functoret_interfacebrief_det = intfacebrief_chck
    End Function
    ''' <summary>
    ''' Returns the speed text for one interface of the selected device from jconfig_buf.jcf in
    ''' gstrpath. The device block starts with a line exactly "Begin &lt;device&gt;". Interface
    ''' blocks must start with exactly 10 spaces, then "Begin &lt;interface&gt;".
    ''' </summary>
    Private Function fndspeedofinterfacetype(ByVal interfacetype As String) As String
        Dim filenum, i As Integer
        Dim filelines() As String
        Dim strline As String
        Dim speedofinterface As String = ""
        Dim appendinterfacename As String
        ' The file is looked up afresh under gstrpath on each call. If it is missing, FileOpen
        ' raises an exception, and nothing in this function handles it.
        Dim filename As String = gstrpath & "\jconfig_buf.jcf"
        ' FreeFile supplies a file number not in use by other open files, so this handle cannot
        ' collide with one opened elsewhere.
        filenum = FreeFile()
        FileOpen(filenum, filename, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        While (Not EOF(filenum))
            strline = LineInput(filenum)
            ' The device header must match exactly, including case and the single space after
            ' "Begin". Lines with trailing spaces are not recognised.
            If strline = "Begin " & system_device Then
                ' appendinterfacename acts as a flag. It holds the device name until the first
                ' interface match and is cleared afterwards, which stops later matches.
                appendinterfacename = system_device
                ' This inner loop reads to the end of the file, not to the end of the device
                ' block. The first matching interface line anywhere after the device header is
                ' therefore taken.
                While Not EOF(filenum)
                    strline = LineInput(filenum)
                    ' Clearing appendinterfacename after the first match means a later block with
                    ' the same interface name is ignored.
                    If strline = "          Begin " & interfacetype And appendinterfacename = system_device Then
                        ' The first line containing "speed" at or after the interface header is
                        ' used, even if that line lies in a later block.
                        Do Until InStr(strline, "speed") > 0
                            ' If the file ends before a "speed" line, control returns to the inner
                            ' While, which sees EOF and stops.
                            If EOF(filenum) Then Continue While
                            strline = LineInput(filenum)
                        Loop
                        speedofinterface = strline
                        appendinterfacename = ""
                    End If
                End While
            End If
        End While
        ' The file number is released here on every path except an exception. The match and the
        ' EOF exits both reach this line.
        FileClose(filenum)
        ' The first 23 characters of the speed line are dropped, so the value must start at column
        ' 24. A line of 23 leading characters followed by "100m" yields "100m".
        If Len(speedofinterface) >= 23 Then speedofinterface = Strings.Right(speedofinterface, Len(speedofinterface) - 23) Else speedofinterface = ""
        speedofinterface = Trim(speedofinterface)
        ' An interface not found yields "". functoret_interfacebrief_det then appends "bps" to it,
        ' so such an interface shows "Speed: bps", while "unassigned" is shown unchanged.
        fndspeedofinterfacetype = speedofinterface
    End Function
    Private Function functoret_showinterface_tersedet() As String
        'to show the command
        Dim srintstatus As String = ""
        Dim srintstat As String = ""
        Dim lnkstat As String = ""
        Dim dif_inti2det As String
        Dim phyinterface As String = ""
        Dim drloc As OleDbDataReader
        Dim bolstat As Boolean
        Dim intfaceterse_chk As String = "interface    Admin   Link   Proto   Local             Remote"
        ' Addresses are printed as stored, so a row with the address text "UA" shows "UA" in the
        ' Local column.
        Dim cmdloc As OleDbCommand = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name = ?", con)
        cmdloc.Parameters.AddWithValue("?", system_device)
        drloc = cmdloc.ExecuteReader()
        While drloc.Read()
            phyinterface = drloc(0)
            ' Admin and Link both come from the one int_status flag, so the two columns never
            ' differ.
            bolstat = drloc(1)
            dif_inti2det = drloc(2)
            If bolstat = True Then
                srintstatus = "up"
                lnkstat = "up"
            ElseIf bolstat = False Then
                srintstatus = "down"
                lnkstat = "down"
            End If
            ' Column widths are 13, 8, 7 and 18. A longer interface name or address makes Space
            ' throw. Protocol is always "inet" and Remote always "0/0".
            intfaceterse_chk = intfaceterse_chk & vbCrLf & phyinterface & Space(13 - Len(phyinterface)) & srintstatus & Space(8 - Len(srintstatus)) & _
            lnkstat & Space(7 - Len(lnkstat)) & "inet    " & dif_inti2det & Space(18 - Len(dif_inti2det)) & "0/0"
        End While
        drloc.Close()
        functoret_showinterface_tersedet = intfaceterse_chk
    End Function
    Private Function functoret_show_ripneighbourdet() As String
        'to show the command
        Dim lngcount As Integer
        Dim intstat As String = ""
        Dim ripneighbour_chk As String = ""
        Dim dr As OleDbDataReader
        Dim rip_int As String
        Dim rip_intip As String
        Dim rip_intstat As String
        Dim rip_desintip As String
        Dim sd_mode As String = ""
        Dim bolintstat As Boolean
        Dim recvmode As String = "2"
        ' The header's column widths match the padding below: Neighbor 12, State 7, Source 18 and
        ' Destination 22.
        ripneighbour_chk = "Neighbor    State  Source Address    Destination Address   SendMode   ReceiveMode   InMet"
        ' Only interfaces whose protocol is 'r' are listed as RIP neighbours.
        Dim cmd As OleDbCommand = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name = ? and interface_details_pmt.interface_protocol='r' ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dr = cmd.ExecuteReader()
        While dr.Read()
            rip_intip = dr(0)
            rip_int = dr(1)
            rip_desintip = dr(3)
            ' A next hop of "UA" counts as no known neighbour address. The row is then shown as
            ' multicast to the standard RIP version 2 group address, and any stored next hop is
            ' shown as broadcast.
            If rip_desintip = "UA" Then
                sd_mode = "mcast"
                rip_desintip = "224.0.0.9"
            Else
                sd_mode = "bcast"
                rip_desintip = dr(3)
            End If
            bolintstat = dr(2)
            If bolintstat = True Then
                intstat = "Up"
            ElseIf bolintstat = False Then
                intstat = "Dn"
            End If
            ' Both "mcast" and "bcast" are 5 characters, so adding Space(6) fills the 11-wide
            ' SendMode column. "none" plus Space(10) fills the 14-wide ReceiveMode column. InMet
            ' is always 1.
            ripneighbour_chk = ripneighbour_chk & vbCrLf & rip_int & _
            Space(12 - Len(rip_int)) & intstat & Space(7 - Len(intstat)) & _
            rip_intip & Space(18 - Len(rip_intip)) & rip_desintip & Space(22 - Len(rip_desintip)) & sd_mode & Space(6) & "none" & Space(10) & "1"
        End While
        dr.Close()
        functoret_show_ripneighbourdet = ripneighbour_chk
    End Function
    Private Function functoret_show_ospfneighbourdet() As String
        Dim lngcount As Integer
        Dim ospfneighbour_chk As String = ""
        ' "Full " followed by Space(2) is 7 characters, which matches the 7-wide State column in
        ' the header.
        Dim spfneighstat As String = "Full "
        Dim dr As OleDbDataReader
        Dim drcopy As OleDbDataReader
        Dim drpriority As OleDbDataReader
        Dim drneighbourid As OleDbDataReader
        Dim strintname, nextintip, nbrid As String
        Dim splitvaluebr() As String
        Dim drcheck As Boolean
        Dim bigadd, smalladd As String
        Dim i As Integer
        Dim calcip As String
        nbrid = ""
        ospfneighbour_chk = "Address           Interface   State  ID                Pri  Dead"
        ' Lists this device's OSPF interfaces that have a known next-hop address. Interfaces
        ' marked "UA" are left out.
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT [interface_details_pmt].[interface_name], [interface_details_pmt].[next_interface_ip] FROM interface_details_pmt INNER JOIN dev_names ON [interface_details_pmt].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_pmt].[interface_protocol] = 'o' and [interface_details_pmt].[next_interface_ip] <> 'UA' ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dr = cmd.ExecuteReader()
        While dr.Read()
            strintname = dr(0)
            nextintip = dr(1)
            ' The neighbour ID is reset for each interface, so a next hop owned by no OSPF
            ' interface prints an empty ID rather than the previous row's ID.
            nbrid = ""
            ' Finds the OSPF interface, on any device, that owns the next-hop address, to learn
            ' which device is the neighbour.
            Dim cmdcopy As OleDbCommand = New OleDbCommand("SELECT interface_protocol,dev_num FROM interface_details_pmt where interface_protocol = 'o' and interface_ip = ? ", con)
            cmdcopy.Parameters.AddWithValue("?", nextintip)
            drcopy = cmdcopy.ExecuteReader()
            ' Only the first interface owning the next-hop address is read, and its dev_num,
            ' column 1, decides which device's addresses supply the neighbour ID.
            If drcopy.HasRows = True Then
                drcopy.Read()
                ' Seeds the neighbour ID with the first non-"UA" address of the neighbour device.
                ' The loop below replaces it with any address that compares greater.
                Dim cmdpriority As OleDbCommand = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = ? and interface_ip <> 'UA' ", con)
                cmdpriority.Parameters.AddWithValue("?", drcopy(1))
                drpriority = cmdpriority.ExecuteReader()
                If drpriority.HasRows = True Then
                    drpriority.Read()
                    nbrid = drpriority("interface_ip")
                End If
                ' This reader is closed before the next one opens, while dr stays open for the
                ' outer loop.
                drpriority.Close()
                ' This repeats the seed query so that every address of the neighbour device can be
                ' compared with the current best.
                Dim cmdneighbourid As OleDbCommand = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = ? and interface_ip <> 'UA' ", con)
                cmdneighbourid.Parameters.AddWithValue("?", drcopy(1))
                drneighbourid = cmdneighbourid.ExecuteReader()
                While drneighbourid.Read()
                    ' nbrid is split again on each pass because an earlier pass may have replaced
                    ' it with a greater address.
                    splitvaluebr = Split(nbrid, ".")
                    Dim splitvalueneigh() As String = Split(drneighbourid("interface_ip"), ".")
                    ' Only four-part dotted addresses are compared. Others leave nbrid unchanged.
                    If UBound(splitvaluebr) = 3 And UBound(splitvalueneigh) = 3 Then
                        bigadd = splitvaluebr(0).PadLeft(3, "0"c)
                        smalladd = splitvalueneigh(0).PadLeft(3, "0"c)
                        For i = 1 To 3
                            bigadd = bigadd & splitvaluebr(i).PadLeft(3, "0"c)
                            smalladd = smalladd & splitvalueneigh(i).PadLeft(3, "0"c)
                        Next
                        If bigadd < smalladd Then
                            nbrid = drneighbourid("interface_ip")
                        End If

                    End If
                End While
                drneighbourid.Close()
            End If
            ' drcopy is closed on every pass, including when no owner was found, before the outer
            ' reader moves to the next row.
            drcopy.Close()
            ' State "Full", priority 125 and dead time 37 are fixed for every neighbour.
            ospfneighbour_chk = ospfneighbour_chk & vbCrLf & nextintip & Space(18 - Len(nextintip)) & strintname & Space(12 - Len(strintname)) & spfneighstat & Space(2) & nbrid & Space(18 - Len(nbrid)) & "125" & Space(2) & "37"
        End While
        dr.Close()
        ' The result always starts with the header, so a device with no OSPF neighbours still gets
        ' the header line alone.
        functoret_show_ospfneighbourdet = ospfneighbour_chk
    End Function
    Private Function functoret_show_ospfinterface() As String
        Dim dr As OleDbDataReader
        Dim str_ospfinterface As OleDbCommand
        ' Each OSPF interface is joined to its area through ospf_interfaces_pmt.ref, and the area
        ' to the device.
        str_ospfinterface = New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
        str_ospfinterface.Parameters.AddWithValue("?", system_device)
        dr = str_ospfinterface.ExecuteReader()
        ' The header widths are Interface 12, State 10 and Area 16, and the padding in each row
        ' below follows them.
        Dim str_ospfinterface_chck As String = "Interface   State     Area            DR ID     BDR ID    Nbrs"
        While dr.Read()
            str_ospfinterface_chck = str_ospfinterface_chck & vbCrLf & dr(1) & Space(12 - Len(dr(1))) & "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & dr(0) & Space(16 - (6 + Len(dr(0)))) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
        End While
        dr.Close()
        ' Interfaces come back in provider order, one row per ospf_interfaces_pmt entry joined to
        ' an area of this device.
        functoret_show_ospfinterface = str_ospfinterface_chck
    End Function
#End Region
End Class
