Imports System.IO
Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' The Cisco console simulator behind the licence gate: opened through clsciscoswitchsim as the
''' main window opens it, and typed into as a user types (its key handlers run as the keys run them).
''' </summary>
Public Class DllCiscoSwitchsimTests
    Implements IDisposable

    ''' <summary>
    ''' The console form that the constructor finds among the open forms. Every helper below reads
    ''' its txtconsole text or drives its private key handler, so all tests act on this one window.
    ''' </summary>
    Private con As dllCiscoSwitchsim.frmconsole

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so this setup runs before every test. It resets
    ''' the data, creates an empty cisco_switchsim.txt under labs, opens the simulator through
    ''' callingmainform, and presses Enter so the console writes its first prompt.
    ''' </summary>
    Public Sub New()
        TestSupport.ResetData()
        ' File.Create returns an open stream, and Close releases it so the file is not held open.
        ' The exit test later checks that this file is gone.
        File.Create(Path.Combine(TestSupport.AppDir, "labs", "cisco_switchsim.txt")).Close()
        Dim swsim As New dllCiscoSwitchsim.clsciscoswitchsim
        ' The path is set before callingmainform, which is the call that opens the console.
        swsim.getdatabase_path = TestSupport.AppDir
        ' The call runs through TestSupport.Messages with MsgBoxResult.Ok given as the answer for
        ' message boxes raised while the main form opens.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() swsim.callingmainform())
        ' Single throws if no console is open or if more than one is, so a console left open by an
        ' earlier test makes setup fail here.
        con = Application.OpenForms.OfType(Of dllCiscoSwitchsim.frmconsole)().Single()
        ' Enter on the still-empty line makes the console write its prompt. ModesFollowThePrompt's
        ' first check reads that prompt as SW1>.
        Key(Keys.Enter)
    End Sub

    ''' <summary>
    ''' Closing the console runs through TestSupport.Messages with Ok as the answer. Without this
    ''' close, the next test's constructor would find two consoles and Single would throw.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestSupport.Messages(MsgBoxResult.Ok, Sub() con.Close())
    End Sub

    ''' <summary>
    ''' txtconsole_KeyDown is private, so it is found by reflection and invoked with the text box as
    ''' sender, as a real key press would run it. The keydata value may carry modifier bits, for
    ''' example Keys.Control Or Keys.Z.
    ''' </summary>
    Private Sub Key(ByVal keydata As Keys)
        Dim e As New KeyEventArgs(keydata)
        ' If the handler is renamed, GetMethod returns Nothing and the Invoke call throws a
        ' NullReferenceException.
        con.GetType().GetMethod("txtconsole_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(con, {con.txtconsole, e})
    End Sub

    ''' <summary>Types the line and presses Enter; returns what the console wrote after it.</summary>
    Private Function Typed(ByVal line As String) As String
        ' AppendText puts the command after the current prompt, as keystrokes would. The length is
        ' read after appending, so the returned text starts with what Enter produced and leaves
        ' out the echoed command.
        con.txtconsole.AppendText(line)
        Dim before As Integer = con.txtconsole.Text.Length
        Key(Keys.Enter)
        ' A long answer stops at --More--; Space shows the next page.
        While con.txtconsole.Text.EndsWith(" --More-- ")
            ' The loop stops once the text no longer ends with the marker, so the returned text
            ' holds every page of a long answer.
            Key(Keys.Space)
        End While
        ' Substring(before) drops everything up to and including the typed command. For example,
        ' if before is 120, the result starts at character 120.
        Return con.txtconsole.Text.Substring(before)
    End Function

    ''' <summary>
    ''' The last line is the current prompt line, including anything appended after it but not yet
    ''' entered; HelpCompletionAndHistory relies on this.
    ''' </summary>
    Private Function LastLine() As String
        Return con.txtconsole.Lines.Last()
    End Function

    ''' <summary>
    ''' The query runs against switch_simulator_db through TestSupport, and its single result is
    ''' returned as an Object. The asserts compare that value as a string or convert it. The
    ''' function is Shared because it uses no console state.
    ''' </summary>
    Private Shared Function Sql(ByVal query As String) As Object
        Return TestSupport.Sql("switch_simulator_db", query)
    End Function

    <Fact>
    Public Sub ModesFollowThePrompt()
        Assert.Equal("SW1>", LastLine())
        Typed("enable")
        Typed("conf t")
        Assert.Equal("SW1(config)#", LastLine())
        Typed("interface fa0/1")
        ' A second interface command given in config-if mode is accepted there and leaves the
        ' prompt at config-if.
        Typed("interface fa0/2")
        Assert.Equal("SW1(config-if)#", LastLine())
        Typed("exit")
        Typed("vlan 10")
        Assert.Equal("SW1(config-vlan)#", LastLine())
        ' Ctrl+Z is sent as one key value with the Control bit set. It leaves config-vlan and
        ' returns straight to the privileged prompt SW1#.
        Key(Keys.Control Or Keys.Z)
        Assert.Equal("SW1#", LastLine())
        ' vlan database is entered from privileged mode, and exit from it returns there. That is
        ' why configure terminal follows.
        Typed("vlan database")
        Assert.Equal("SW1(vlan)#", LastLine())
        Typed("exit")
        Typed("configure terminal")
        Typed("interface range fastethernet 0/1 - 4")
        Assert.Equal("SW1(config-if-range)#", LastLine())
        Typed("exit")
        Typed("line vty 0 4")
        Assert.Equal("SW1(config-line)#", LastLine())
        Typed("exit")
        Typed("router rip")
        Assert.Equal("SW1(config-router)#", LastLine())
        Typed("end")
        Typed("disable")
        Assert.Equal("SW1>", LastLine())
    End Sub

    <Fact>
    Public Sub HostnameRenamesThePromptAndRefusesANameInUse()
        Typed("enable")
        Typed("configure terminal")
        ' SW2 is another device in the default lab, so the rename is refused and the prompt keeps
        ' SW1.
        Assert.Contains("this host name is already assigned", Typed("hostname SW2"))
        ' The range is configured and then left before the rename, so the database check below
        ' covers ports of a range that is no longer active.
        Typed("interface range fastethernet 0/1 - 4")
        Typed("switchport mode access")
        Typed("exit")
        Typed("hostname Core")
        Assert.Equal("Core(config)#", LastLine())
        ' The name is not written into the ports' vlan rows of the range left before.
        Assert.Equal("1", Sql("select SW1 from switchvariables where Config_Variable='FastEthernet0/1_vlan'"))
    End Sub

    <Fact>
    Public Sub MistakesGetTheirAnswerAndTheConsoleGoesOn()
        ' An unknown word in user mode gets the invalid-input answer, and the next command still
        ' runs.
        Assert.Contains("% Invalid input detected", Typed("foo"))
        ' en is taken as an abbreviation of enable.
        Typed("en")
        Typed("configure terminal")
        ' hostname without a name is incomplete, and the console stays in config mode, as the next
        ' check shows.
        Assert.Contains("% Incomplete command.", Typed("hostname"))
        Assert.Equal("SW1(config)#", LastLine())
    End Sub

    <Fact>
    Public Sub HelpCompletionAndHistory()
        Typed("enable")
        ' The text is appended without Enter, so Tab completes the partial word in place: sh
        ' becomes show followed by a space.
        con.txtconsole.AppendText("sh")
        Key(Keys.Tab)
        Assert.Equal("SW1#show ", LastLine())
        ' A question mark is Shift+OemQuestion. Help lists the words that can follow, then writes
        ' the typed line again, so the last line is unchanged.
        Key(Keys.Shift Or Keys.OemQuestion)
        Assert.Contains("running-config", con.txtconsole.Text)
        Assert.Equal("SW1#show ", LastLine())
        ' Typed appends history to the show already on the line, so the command that runs is show
        ' history.
        Typed("history")
        ' Up recalls the last command into the prompt line.
        Key(Keys.Up)
        Assert.Equal("SW1#show history", LastLine())
    End Sub

    <Fact>
    Public Sub HelpAfterAnAbbreviatedWordListsTheNextWords()
        Typed("enable")
        ' Because of the space after the abbreviation, help lists what follows show. The
        ' DoesNotContain check confirms that help text for other top-level words is not printed.
        con.txtconsole.AppendText("sh ")
        Key(Keys.Shift Or Keys.OemQuestion)
        Assert.Contains("running-config", con.txtconsole.Text)
        Assert.DoesNotContain("Enter configuration mode", con.txtconsole.Text)
    End Sub

    <Fact>
    Public Sub TheButtonsLieInsideTheWindowAndExitEndsTheSession()
        For Each but In {con.cmdnetwdgm, con.cmdexit}
            ' Each button's bounds are converted to screen coordinates and then into the form's
            ' client coordinates, so the check holds wherever the form sits. The button's text
            ' labels any failure.
            Assert.True(con.ClientRectangle.Contains(con.RectangleToClient(but.RectangleToScreen(but.ClientRectangle))), but.Text)
        Next
        ' Exit runs under TestSupport.Messages with Ok as the answer. Afterwards the marker file
        ' created in the constructor must be gone.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() con.cmdexit.PerformClick())
        Assert.False(File.Exists(Path.Combine(TestSupport.AppDir, "labs", "cisco_switchsim.txt")))
    End Sub

    <Fact>
    Public Sub ALabLoadsAndTheTypedConfigurationIsChecked()
        ' A second clsciscoswitchsim hands a lab over while the constructor's console is still
        ' open.
        Dim swsim As New dllCiscoSwitchsim.clsciscoswitchsim
        swsim.getdatabase_path = TestSupport.AppDir
        ' The lab path is given relative to AppDir, with a leading backslash.
        swsim.loadthelab("\labs\ios_hostname.exp", "Setting Host Name")
        Key(Keys.Enter)
        ' The lab brings its own starting hostname, Switch, in place of the default SW1.
        Assert.Equal("Switch>", LastLine())
        Typed("enable")
        Typed("configure terminal")
        Typed("hostname SW1")
        ' labind 1 is the row of the loaded lab. userans and labsuccess read true once the typed
        ' hostname matches the expected answer.
        Assert.True(CBool(Sql("select userans from LabDemoConsole_Answers where labind=1")))
        Assert.True(CBool(Sql("select labsuccess from Lab_DemoAnswers where labind=1")))
        ' Handed over again while open, the lab being left is saved and comes back from user_conf.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() swsim.loadthelab("\labs\ios_hostname.exp", "Setting Host Name"))
        ' The configuration of the lab being left is written to user_conf before the same lab
        ' loads again.
        Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "user_conf", "ios_hostname_temp_1.con")))
        Key(Keys.Enter)
        ' The prompt SW1> shows that the saved hostname was restored rather than the lab's Switch.
        Assert.Equal("SW1>", LastLine())
    End Sub

    <Fact>
    Public Sub ALabWithABlankLineAmongTheDeviceSettingsLoads()
        Dim lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, "labs", "ios_hostname.exp")).ToList()
        ' IndexOf finds the first line equal to vtp_mode:server, and the empty line goes just
        ' before it, inside the device settings. If that line were missing, IndexOf would give -1
        ' and Insert would throw.
        lines.Insert(lines.IndexOf("vtp_mode:server"), "")
        Dim labfile As String = Path.Combine(TestSupport.AppDir, "labs", "blank_line.exp")
        File.WriteAllLines(labfile, lines)
        ' The Finally block deletes the copy even if loading throws, so no other test sees
        ' blank_line.exp.
        Try
            Dim swsim As New dllCiscoSwitchsim.clsciscoswitchsim
            swsim.getdatabase_path = TestSupport.AppDir
            swsim.loadthelab("\labs\blank_line.exp", "Setting Host Name")
        Finally
            File.Delete(labfile)
        End Try
        Key(Keys.Enter)
        Assert.Equal("Switch>", LastLine())
        ' A vtp_mode of server shows that the settings after the blank line were still loaded.
        Assert.Equal("server", Sql("select SW1 from switchvariables where Config_Variable='vtp_mode'"))
    End Sub

    <Fact>
    Public Sub LeavingAResetLabClearsOnlyItsOwnResetFlag()
        ' A second exercise row gives the update two rows to set, so the check can tell which row
        ' was cleared.
        Sql("insert into Lab_DemoExercises (labind, labname, labfile, labdesc, lab_reset) values (2, 'Other', '\labs\other.exp', 'Other', 1)")
        Sql("update Lab_DemoExercises set lab_reset=1")
        Dim swsim As New dllCiscoSwitchsim.clsciscoswitchsim
        swsim.getdatabase_path = TestSupport.AppDir
        swsim.loadthelab("\labs\ios_hostname.exp", "Setting Host Name")
        ' Loading again while the lab is open leaves the first lab. Ordered by labind,
        ' group_concat gives 0,1: labind 1 is cleared and labind 2 keeps its flag.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() swsim.loadthelab("\labs\ios_hostname.exp", "Setting Host Name"))
        Assert.Equal("0,1", Sql("select group_concat(lab_reset) from (select lab_reset from Lab_DemoExercises order by labind)"))
    End Sub

    <Fact>
    Public Sub InterfaceConfigurationIsStoredAndShown()
        Typed("enable")
        Typed("configure terminal")
        Typed("interface vlan 1")
        ' The address goes on the vlan 1 interface, which show ip interface brief lists as vlan 1.
        Typed("ip address 192.168.1.20 255.255.255.0")
        Typed("no shutdown")
        Typed("exit")
        Typed("interface fa0/5")
        ' Shutting down fa0/5 is what makes show interfaces report it as down at the end of the
        ' test.
        Typed("shutdown")
        Typed("switchport mode access")
        Typed("switchport port-security")
        Typed("switchport port-security maximum 2")
        Typed("switchport port-security violation restrict")
        ' The static secure address is also expected in the running-config.
        Typed("switchport port-security mac-address 0011.2233.4455")
        Typed("exit")
        Typed("interface fa0/6")
        Typed("switchport mode access")
        Typed("switchport port-security")
        ' fa0/6 gets its own maximum of 3, which the last check below reads back next to fa0/5's
        ' 2.
        Typed("switchport port-security maximum 3")
        Typed("exit")
        Typed("interface fa0/7")
        Typed("switchport mode trunk")
        Typed("switchport trunk encapsulation dot1q")
        ' end returns to privileged mode, where the show commands below run.
        Typed("end")
        Assert.Matches("vlan 1 +192\.168\.1\.20", Typed("show ip interface brief"))
        Dim strport As String = Typed("show port-security interface FastEthernet 0/5")
        Assert.Contains("Violation Mode              :  restrict", strport)
        Assert.Contains("Maximum MAC Addresses       :  2", strport)
        Assert.Contains("Fa0/5       2              1             0                  restrict", Typed("show port-security"))
        Assert.Contains("Operational mode: trunk", Typed("show interfaces FastEthernet 0/7 switchport"))
        Assert.Contains("fa0/7   on      802.1q", Typed("show interfaces trunk"))
        Dim strrun As String = Typed("show running-config")
        Assert.Contains("switchport port-security mac-address 0011.2233.4455", strrun)
        Assert.Contains("192.168.1.20", strrun)
        Assert.Contains("FastEthernet0/5 is down , line protocol is down", Typed("show interfaces"))
        ' Each port keeps its own port-security row.
        Assert.Equal("0/5:2,0/6:3", Sql("select group_concat(port||':'||max_macaddr, ',') from (select * from port_security order by port)"))
    End Sub

    <Fact>
    Public Sub VlanDatabaseAndVtpSettingsAreShown()
        Typed("enable")
        ' In vlan database mode, a vlan is added with its name in one command.
        Typed("vlan database")
        Assert.Contains("VLAN  20  added", Typed("vlan 20 name Eng"))
        Typed("exit")
        Typed("configure terminal")
        Typed("vtp mode transparent")
        Typed("vtp domain Lab")
        Typed("vtp password secret")
        Typed("end")
        Dim strvtp As String = Typed("show vtp status")
        Assert.Contains("VTP Operating Mode              : transparent", strvtp)
        Assert.Contains("VTP Domain Name                 : Lab", strvtp)
        ' The password is stored as typed, under the column named after the device, SW1.
        Assert.Equal("secret", Sql("select SW1 from switchvariables where Config_Variable='vtp_pass'"))
        Assert.Matches("20 +Eng +active", Typed("show vlan"))
    End Sub

    <Fact>
    Public Sub AVlanAddedIsShownAndOneRemovedIsGone()
        Typed("enable")
        Typed("configure terminal")
        Typed("vlan 10")
        Typed("name Sales")
        Typed("exit")
        Typed("interface fa0/6")
        ' Assigning fa0/6 to vlan 10 makes show vlan list that port on the Sales line.
        Typed("switchport access vlan 10")
        Typed("end")
        Assert.Matches("10 +Sales +active +fa0/6", Typed("show vlan"))
        Typed("configure terminal")
        ' no vlan 10 removes the vlan, so its name no longer appears in show vlan.
        Typed("no vlan 10")
        Typed("end")
        Assert.DoesNotContain("Sales", Typed("show vlan"))
        ' A number removed on one switch stays on another.
        Typed("configure terminal")
        ' vlan 20 is created on SW1 before the console moves to SW2.
        Typed("vlan 20")
        Typed("end")
        ' ChooseInDiagram moves the console to SW2, which starts again in user mode.
        ChooseInDiagram("SW2")
        Typed("enable")
        Typed("configure terminal")
        ' SW2 creates and then removes its own vlan 20. A count of 1 afterwards means only SW1's
        ' row is left.
        Typed("vlan 20")
        Typed("exit")
        Typed("no vlan 20")
        Typed("end")
        Assert.Equal(1, Convert.ToInt32(Sql("select count(*) from vlan_info where vlan_num=20")))
    End Sub

    <Fact>
    Public Sub SpanningTreeAndStaticMacAddressesAreApplied()
        Typed("enable")
        Typed("configure terminal")
        ' 4096 is accepted here, while 5000 is refused in ValuesAreCheckedAgainstTheirSyntax.
        Typed("spanning-tree vlan 1 priority 4096")
        Typed("spanning-tree vlan 1 hello-time 3")
        ' The static entry ties the address to vlan 1 and port 0/8, which the last regex reads
        ' back in that order.
        Typed("mac-address-table static 0011.2233.4466 vlan 1 interface fastethernet 0/8")
        Typed("interface fa0/9")
        ' portfast is set in interface mode on fa0/9.
        Typed("spanning-tree portfast")
        Typed("end")
        Dim strstp As String = Typed("show spanning-tree vlan 1")
        Assert.Contains("Root ID Priority 4096", strstp)
        Assert.Contains("Hello Time 3 sec", strstp)
        Assert.Contains("Bridge ID Priority 4096", Typed("show spanning-tree"))
        Assert.Contains("Switch is in pvst mode", Typed("show spanning-tree summary"))
        Assert.Matches("1 +0011\.2233\.4466 +static +0/8", Typed("show mac-address-table"))
    End Sub

    <Fact>
    Public Sub RoutingProcessesTakeTheirNetworks()
        Typed("enable")
        Typed("configure terminal")
        ' router rip enters config-router, as the prompt check shows.
        Typed("router rip")
        Assert.Equal("SW1(config-router)#", LastLine())
        Typed("version 2")
        Typed("network 192.168.1.0")
        Typed("exit")
        Typed("router ospf 1")
        ' OSPF takes a process number, a wildcard mask and an area. EIGRP below takes an
        ' autonomous system number.
        Typed("network 192.168.1.0 0.0.0.255 area 0")
        Typed("exit")
        Typed("router eigrp 10")
        Typed("network 192.168.1.0")
        Typed("exit")
        ' The DoesNotContain check covers the whole console text, so no error beginning with % may
        ' appear anywhere in the session.
        Typed("no router rip")
        Assert.DoesNotContain("%", con.txtconsole.Text)
        Assert.Equal("SW1(config)#", LastLine())
    End Sub

    <Fact>
    Public Sub CopyWriteAndEraseChangeTheStartupConfiguration()
        Typed("enable")
        Typed("configure terminal")
        Typed("hostname Core")
        Typed("end")
        ' Copying saves the running configuration with the hostname Core, which show
        ' startup-config then contains.
        Typed("copy running-config startup-config")
        Assert.Contains("Core", Typed("show startup-config"))
        ' After erase, show startup-config reports that no configuration is present.
        Typed("erase startup-config")
        Assert.Contains("Non-volatile configuration memory is not present", Typed("show startup-config"))
        ' write memory saves again, so the startup configuration shows the building text once
        ' more.
        Typed("write memory")
        Assert.Contains("Building configuration", Typed("show startup-config"))
    End Sub

    <Fact>
    Public Sub ShowCommandsAnswer()
        Typed("enable")
        Assert.Contains("Configuration register is 0xF", Typed("show version"))
        Assert.Contains("Directory of flash:/", Typed("show flash"))
        Assert.Contains("FastEthernet0/1 is up , line protocol is up", Typed("show interfaces"))
        ' The history holds this session's commands, so both earlier show commands appear in it.
        Dim strhis As String = Typed("show history")
        Assert.Contains("show version", strhis)
        Assert.Contains("show flash", strhis)
    End Sub

    <Fact>
    Public Sub PingTracerouteAndTelnetReachADeviceByName()
        ' These commands run in user mode, without enable.
        Assert.Contains("Success rate is 100 percent", Typed("ping SW2"))
        ' SW3 resolves to the address 192.168.1.4.
        Assert.Contains("Tracing route to  192.168.1.4", Typed("traceroute SW3"))
        Assert.DoesNotContain("% Unrecognized host", Typed("telnet SW2"))
        Assert.Contains("!!!!!", Typed("telnet R1"))
        ' R9 is not a device of the lab, so the host is unrecognized.
        Assert.Contains("% Unrecognized host", Typed("telnet R9"))
    End Sub

    <Fact>
    Public Sub PingAnswersAReachableAddressAndRefusesAnUnknownOne()
        Typed("enable")
        Assert.Contains("!!!!!", Typed("ping 192.168.1.3"))
        ' An address outside the lab's devices gets the unreachable answer.
        Assert.Contains("% Destination unreachable", Typed("ping 10.1.1.1"))
    End Sub

    <Fact>
    Public Sub TheNetworkDiagramShowsTheLabAndSwitchesTheConsole()
        Dim strdevices As String = ""
        Dim strdesc As String = ""
        Dim blnimage As Boolean
        ' PerformClick does not return until the diagram closes, so the diagram is read and driven
        ' from a timer's Tick handler. The timer is started before the click.
        Dim t As New Timer() With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of dllCiscoSwitchsim.NetworkDiagramForm)().ToList()
                                   ' The timer stops first, so the handler does not run again
                                   ' while the diagram closes.
                                   t.Stop()
                                   strdevices = String.Join(",", d.cmbodevlist.Items.Cast(Of Object)())
                                   strdesc = d.lblnetlabel.Text
                                   blnimage = d.DiagramPictureBox.Image IsNot Nothing
                                   ' Choosing SW2 and clicking select-and-exit closes the diagram
                                   ' and points the console at SW2.
                                   d.cmbodevlist.Text = "SW2"
                                   d.butselandexit.PerformClick()
                               Next
                           End Sub
        t.Start()
        con.cmdnetwdgm.PerformClick()
        t.Dispose()
        Assert.Equal("SW1,SW2,SW3,R1", strdevices)
        ' TrimEnd drops trailing whitespace from the label before comparing.
        Assert.Equal("Default network", strdesc.TrimEnd())
        Assert.True(blnimage)
        ' Enter makes the console write the new device's prompt.
        Key(Keys.Enter)
        Assert.Equal("SW2>", LastLine())
    End Sub

    ''' <summary>Chooses devname in the network diagram's device list and starts the console on it.</summary>
    Private Sub ChooseInDiagram(ByVal devname As String)
        ' This uses the same timer pattern as the diagram test, because the click returns only
        ' once the diagram has closed.
        Dim t As New Timer() With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of dllCiscoSwitchsim.NetworkDiagramForm)().ToList()
                                   t.Stop()
                                   d.cmbodevlist.Text = devname
                                   d.butselandexit.PerformClick()
                               Next
                           End Sub
        t.Start()
        con.cmdnetwdgm.PerformClick()
        t.Dispose()
        ' Enter writes the chosen device's prompt, so LastLine reads that device's prompt.
        Key(Keys.Enter)
    End Sub

    <Fact>
    Public Sub TheRouterAnswersEnableShowVersionAndPing()
        ChooseInDiagram("R1")
        Typed("enable")
        Assert.Equal("R1#", LastLine())
        Assert.Contains("Configuration register is 0xF", Typed("show version"))
        ' After a ping, the prompt returns to R1#.
        Assert.Contains("Success rate is 100 percent", Typed("ping SW1"))
        Assert.Equal("R1#", LastLine())
        ' A telnet after a ping that succeeded still refuses an unknown address.
        Assert.Contains("% Unrecognized host", Typed("telnet 10.9.9.9"))
        ' telnet to a named lab device still succeeds after the refused address.
        Assert.Contains("!!!!!", Typed("telnet SW1"))
    End Sub

    <Fact>
    Public Sub AnOspfTraceTakesThePathWithTheLowerOspfMetric()
        ' R1 reaches R3 directly over 10.0.6.0 (OSPF metric 10) and through R2 (metrics 50 + 50).
        Sql("insert into device values (1, '2621XM', 'R2'), (1, '2621XM', 'R3')")
        Sql("insert into switch_dev values (5, 'R2'), (6, 'R3')")
        Sql("insert into switch_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, ref) values " &
            "('Serial0/0', '10.0.0.1', '255.255.255.0', 'R2', 'Serial0/0', '10.0.0.2', '255.255.255.0', 1, 4), " &
            "('Serial0/0', '10.0.0.2', '255.255.255.0', 'R1', 'Serial0/0', '10.0.0.1', '255.255.255.0', 1, 5), " &
            "('Serial0/1', '10.0.4.1', '255.255.255.0', 'R3', 'Serial0/0', '10.0.4.2', '255.255.255.0', 1, 5), " &
            "('Serial0/0', '10.0.4.2', '255.255.255.0', 'R2', 'Serial0/1', '10.0.4.1', '255.255.255.0', 1, 6), " &
            "('Serial0/1', '10.0.6.1', '255.255.255.0', 'R3', 'Serial0/1', '10.0.6.2', '255.255.255.0', 1, 4), " &
            "('Serial0/1', '10.0.6.2', '255.255.255.0', 'R1', 'Serial0/1', '10.0.6.1', '255.255.255.0', 1, 6)")
        Sql("update switch_ip set nw_protocol='d' where ref >= 4")
        Sql("insert into ospf_dev (dev_no, dev_name, virtual_link) select dev_no, dev_name, '0' from switch_dev where dev_no >= 4")
        Sql("insert into ospf_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, nw_protocol, ref, metric) " &
            "select int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, 'o', ref, case ip when '10.0.6.1' then 10 else 50 end from switch_ip where ref >= 4")
        ChooseInDiagram("R1")
        Typed("enable")
        Assert.Contains("Tracing route to  10.0.6.1 ", Typed("traceroute 10.0.4.2"))
    End Sub

    <Fact>
    Public Sub ARouterCommandOutsideItsTreeIsInvalidInput()
        ChooseInDiagram("R1")
        Typed("enable")
        ' vlan database is outside the router's command tree, and the prompt stays R1#.
        Assert.Contains("% Invalid input detected", Typed("vlan database"))
        Assert.Equal("R1#", LastLine())
    End Sub

    <Fact>
    Public Sub TheRoutersInterfaceTakesAnAddress()
        ChooseInDiagram("R1")
        Typed("enable")
        Typed("conf t")
        Typed("interface fastethernet 0/0")
        Typed("ip address 192.168.1.5 255.255.255.0")
        Typed("no shutdown")
        Assert.Equal("R1(config-if)#", LastLine())
        ' fastethernet 0/0 on R1 is stored in int_det under the name WAN Slot 0/FastEthernet0.
        Assert.Equal("192.168.1.5", Sql("select ip_address from int_det where int_name = 'WAN Slot 0/FastEthernet0'"))
    End Sub

    <Fact>
    Public Sub AClickOnADeviceInTheNetworkDiagramSwitchesTheConsole()
        ' SW3's record in the lab's file: Panel, left, top, height, width, pnlSW3, SW3.
        Dim lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, "def_switchsim.exp")).Select(Function(l) l.Trim()).ToList()
        ' The start index makes the search look for pnlSW3 only after the img_coordinates marker.
        Dim j = lines.IndexOf("pnlSW3", lines.IndexOf("<img_coordinates>"))
        ' The record order is left, top, height, width, but Rectangle takes width before height.
        ' So j-1 comes before j-2.
        Dim area As New Rectangle(CInt(lines(j - 4)), CInt(lines(j - 3)), CInt(lines(j - 1)), CInt(lines(j - 2)))
        Dim blninside As Boolean
        Dim t As New Timer() With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of dllCiscoSwitchsim.NetworkDiagramForm)().ToList()
                                   t.Stop()
                                   ' The whole area must fit inside the picture box's client area
                                   ' for the click below to land on SW3.
                                   blninside = New Rectangle(Point.Empty, d.DiagramPictureBox.ClientSize).Contains(area)
                                   ' The click lands at the area's centre using integer division.
                                   ' For example, X 100 with width 61 gives 130.
                                   TestSupport.ClickAt(d.DiagramPictureBox, area.X + area.Width \ 2, area.Y + area.Height \ 2)
                                   ' If the click already closed the diagram, Visible is false and
                                   ' Close is skipped.
                                   If d.Visible Then d.Close()
                               Next
                           End Sub
        t.Start()
        con.cmdnetwdgm.PerformClick()
        t.Dispose()
        Assert.True(blninside)
        Key(Keys.Enter)
        Assert.Equal("SW3>", LastLine())
    End Sub

    <Fact>
    Public Sub ValuesAreCheckedAgainstTheirSyntax()
        Typed("enable")
        Typed("configure terminal")
        ' vlan 2000 is refused, and so are port 13 and priority 5000 on the next lines.
        Assert.Contains("% Invalid input detected", Typed("vlan 2000"))
        Assert.Contains("% Invalid input detected", Typed("interface fa0/13"))
        Assert.Contains("% Invalid input detected", Typed("spanning-tree vlan 1 priority 5000"))
        Typed("interface vlan 1")
        ' An octet of 300 makes the address invalid.
        Assert.Contains("% Invalid input detected", Typed("ip address 300.1.1.1 255.255.255.0"))
        Typed("exit")
        Typed("interface fa0/1")
        Assert.Contains("% Invalid input detected", Typed("switchport port-security violation drop"))
        ' A MAC address with only two groups is refused, just as the unknown violation mode drop
        ' is on the line above.
        Assert.Contains("% Invalid input detected", Typed("switchport port-security mac-address 0011.2233"))
        ' Refused values leave the mode unchanged.
        Assert.Equal("SW1(config-if)#", LastLine())
    End Sub

    <Fact>
    Public Sub TheMatcherTakesUniquePrefixesAndRefusesAmbiguousOnes()
        Typed("en")
        ' sh run expands to show running-config because each prefix matches one word.
        Assert.Contains("Building configuration", Typed("sh run"))
        ' The single letter i matches more than one word after show.
        Assert.Contains("% Ambiguous command", Typed("sh i"))
        Typed("conf t")
        ' In config mode, e matches more than one command, for example exit and end, both used in
        ' these tests.
        Assert.Contains("% Ambiguous command", Typed("e"))
        Assert.Equal("SW1(config)#", LastLine())
    End Sub
End Class
