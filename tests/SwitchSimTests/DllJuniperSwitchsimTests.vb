Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports dllJuniperSwitchsim

''' <summary>
''' The Juniper console simulator, opened through clsjuniperswitchsim as the main window opens it, with
''' keys sent to the console as a user types them.
''' </summary>
Public Class DllJuniperSwitchsimTests
    ''' <summary>
    ''' These libX11 functions are declared here and used only by Keys, which gives the console
    ''' window the input focus before keys are sent; the handle arguments are IntPtr.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal revert As Integer, ByVal time As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11" (ByVal display As IntPtr) As Integer
    ''' <summary>
    ''' The display connection is opened on the first call to Keys and then reused by every later
    ''' call in this class, across tests.
    ''' </summary>
    Private Shared display As IntPtr

    ''' <summary>Opens the console on fresh data and presses Enter at the banner.</summary>
    Private Shared Function OpenConsole() As frmswitchsim
        ' ResetData runs before anything opens, so each test starts from the same database and
        ' files. The data path is set on the entry class before callingmainform is called.
        TestSupport.ResetData()
        Dim sim As New clsjuniperswitchsim
        sim.getdatabase_path = TestSupport.AppDir
        sim.callingmainform()
        ' The console window is taken from Application.OpenForms rather than from sim. Last picks
        ' the most recently opened frmswitchsim if more than one is still open.
        Dim f = Application.OpenForms.OfType(Of frmswitchsim)().Last()
        ' In SendKeys syntax "~" is Enter. Pressing it here dismisses the start banner, so every
        ' test begins at the user@SW1> prompt.
        Keys(f, "~")
        Return f
    End Function

    ''' <summary>
    ''' Types keys one at a time (SendKeys syntax). Under Xvfb there is no window manager, so the
    ''' console's window gets the X input focus first; '?' and '"' (which SendKeys maps to other
    ''' characters on Mono) and Tab are raised as the key events they are.
    ''' </summary>
    Private Shared Sub Keys(ByVal f As frmswitchsim, ByVal typed As String)
        If display = IntPtr.Zero Then display = XOpenDisplay(IntPtr.Zero)
        ' Focus is set again on every call, not only the first, because a diagram or message
        ' window may have taken the focus in between.
        XSetInputFocus(display, f.Handle, 1, IntPtr.Zero)
        XFlush(display)
        ' The text box gets focus, and the queue is pumped, before the first key, so the first
        ' SendKeys character lands in txtconsole.
        f.txtconsole.Focus()
        TestSupport.Pump()
        ' The pattern makes a braced SendKeys code one token and any other character its own
        ' token. For example, "sh{TAB}" gives "s", "h" and "{TAB}", and "{UP}{DOWN}" gives two
        ' tokens.
        For Each m As Match In Regex.Matches(typed, "\{[^}]+\}|.")
            If m.Value = "{TAB}" Then
                Dim down As New KeyEventArgs(System.Windows.Forms.Keys.Tab)
                ' OnKeyDown is protected, so it is called through reflection on txtconsole. This
                ' lets the console's key-down handling see Tab before the text changes.
                GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtconsole, New Object() {down})
                ' If nothing marked the key as handled, a tab is appended, as a text box would do.
                ' This is why the completion test trims trailing tabs before comparing.
                If Not down.Handled Then f.txtconsole.AppendText(vbTab)
                ' A key press with character 9 follows the key-down, keeping the down-then-press
                ' order that a real key gives.
                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtconsole, New Object() {New KeyPressEventArgs(ChrW(9))})
            ElseIf m.Value = "?" OrElse m.Value = """" Then
                ' '?' and '"' skip the key-down and go straight to OnKeyPress. If the console
                ' leaves the press unhandled, the character is appended by hand.
                Dim e As New KeyPressEventArgs(m.Value(0))
                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtconsole, New Object() {e})
                If Not e.Handled Then f.txtconsole.AppendText(m.Value)
            Else
                ' SendWait returns only after the keys have been processed, so the pump below sees
                ' their effects.
                SendKeys.SendWait(m.Value)
            End If
            ' The queue is pumped after every token, so the console's reply to one key is in place
            ' before the next key arrives.
            TestSupport.Pump()
        Next
    End Sub

    ''' <summary>Types a line and Enter; returns what the console printed for it.</summary>
    Private Shared Function Run(ByVal f As frmswitchsim, ByVal line As String) As String
        ' The length before the line is typed marks where this command's output starts. For
        ' example, with 120 characters before and 180 after, the last 60 are returned: the echoed
        ' line, its output and the new prompt.
        Dim before = f.txtconsole.TextLength
        Keys(f, line & "~")
        ' Math.Min covers a console that got shorter than it was before the line, for example
        ' after cleared text. Substring then starts at the end and returns an empty string instead
        ' of throwing.
        Return f.txtconsole.Text.Substring(Math.Min(before, f.txtconsole.TextLength))
    End Function

    ''' <summary>Waits while a ping or telnet animation runs, until the prompt is back.</summary>
    Private Shared Sub WaitForPrompt(ByVal f As frmswitchsim, ByVal prompt As String)
        ' The wait is bounded at 400 pump rounds. A prompt that never comes back ends the wait,
        ' and the following assert fails instead of the test hanging.
        For i = 1 To 400
            If f.txtconsole.Text.EndsWith(prompt) Then Exit Sub
            TestSupport.Pump()
        Next
    End Sub

    Private Shared Sub CloseConsole(ByVal f As frmswitchsim)
        ' The close runs inside Messages answered with Ok, so any message box raised while the
        ' console closes does not block the test.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.Close())
    End Sub

    <Fact>
    Public Sub StartShowsTheBannerAndThePrompt()
        Dim f = OpenConsole()
        Try
            Assert.True(f.Visible)
            Assert.Contains("Press ""Enter"" to start", f.txtconsole.Text)
            ' The banner stays in the text above the prompt; the prompt is the last thing printed.
            Assert.EndsWith("user@SW1>", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ShowCommandsShowTheDataOfTheDevice()
        Dim f = OpenConsole()
        Try
            Assert.Contains("model: EX3200-24P", Run(f, "show version"))
            Assert.Matches("ge-0/0/0 +up +up +inet +10\.1\.1\.1", Run(f, "show interfaces terse"))
            Assert.Contains("Default", Run(f, "show vlans"))
            Assert.Contains("Hardware address: 00:19:e2:50:3f:a0", Run(f, "show interfaces ge-0/0/0"))
            Assert.Contains("hostname = SW1", Run(f, "show configuration"))
            ' The BGP row is inserted after the console opened, and the next show command reads
            ' it. The data is therefore taken from the database when each command runs.
            TestSupport.Sql("junos_switchsim", "insert into BGP_negdetails_pmt(group_name,type_name,peer_as,peer_address,dev_num) values('g1','external',4200000001,'10.1.1.2',1)")
            ' The asserted text has the peer AS run straight into "NA" with no space between them.
            Assert.Matches("10\.1\.1\.2 +4200000001NA", Run(f, "show bgp summary"))
            ' me0 exists only through this inserted row with int_status 1. The brief report then
            ' prints it as Enabled, with link up.
            TestSupport.Sql("junos_switchsim", "insert into interface_details_pmt(interface_name,int_status,dev_num) values('me0',1,1)")
            Assert.Matches("Physical interface: me0, Enabled, Physical link is up\r?\nLink-level type: PPP, MTU: 4474, Clocking: Internal,  mode", Run(f, "show interfaces brief"))
            ' VSTP runs on VLAN 10 only; VLAN 20's report still lists the linked ports.
            For Each q In {"insert into stp_details_pmt(dev_num,dev_name) values(1,'SW1'),(2,'SW2'),(3,'SW3')", "insert into vstp_details_pmt(dev_num,dev_name,vlan_id) values(1,'SW1',10),(2,'SW2',10)",
                           "insert into vstp_details_temp select * from vstp_details_pmt", "insert into vlan_details_temp(vlan_id,vlan_name,dev_ref) values(10,'v10',1),(20,'v20',1)"}
                TestSupport.Sql("junos_switchsim", q)
            Next
            ' The VLAN 10 report is run but its output is not checked; only the VLAN 20 output
            ' below is asserted.
            Run(f, "show spanning-tree interface vlan-id 10")
            Assert.Matches("ge-0/0/0\.0 .+BLK +DIS", Run(f, "show spanning-tree interface vlan-id 20"))
            TestSupport.Sql("junos_switchsim", "insert into userlogin_info values('CoreSwitch01','10:00:00','10.1.1.2',1)")
            ' The user name and the address are printed with no separator, as the asserted text
            ' shows.
            Assert.Contains("CoreSwitch0110.1.1.2          10:00:00", Run(f, "show system users"))
            ' The OSPF database needs three pieces: an area row (index 1, area 1), an OSPF
            ' interface row that refers to that index, and protocol 'o' on the interface. Area
            ' number 1 prints as 0.0.0.1.
            TestSupport.Sql("junos_switchsim", "insert into area_pmt(area_index,area_num,dev_num) values(1,1,1)")
            TestSupport.Sql("junos_switchsim", "insert into ospf_interfaces_pmt(ospf_index,interface_name,ref) values(1,'ge-0/0/0',1)")
            TestSupport.Sql("junos_switchsim", "update interface_details_pmt set interface_protocol='o' where interface_name='ge-0/0/0' and dev_num=1")
            Assert.Contains("OSPF link state database, Area 0.0.0.1", Run(f, "show ospf database"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub TheFarSwitchRootsThroughTheNeighbourWithTheBestPriority()
        Dim f = OpenConsole()
        Try
            ' SW4 links to SW2 (priority 4096) and SW3 (priority 0); SW1 (0, lower MAC) is root.
            For Each q In {"insert into dev_names values(4,'SW4')", "insert into switch_macaddr values('SW4','00:19:e2:50:3f:d0')",
                           "insert into interface_details_pmt(interface_name,next_dev,next_interface_name,dev_num) values('ge-0/0/0','SW2','ge-0/0/2',4),('ge-0/0/1','SW3','ge-0/0/2',4)",
                           "update interface_details_pmt set next_dev='SW4',next_interface_name='ge-0/0/' || (dev_num-2) where interface_name='ge-0/0/2' and dev_num in (2,3)",
                           "insert into stp_details_pmt(dev_num,dev_name,bridge_priority) values(1,'SW1',0),(2,'SW2',4096),(3,'SW3',0),(4,'SW4',32768)"}
                TestSupport.Sql("junos_switchsim", q)
            Next
            ' The console output is not read here. The command is run so that the tempstp table is
            ' rebuilt, and the asserts query that table.
            Run(f, "show spanning-tree interface")
            ' group_concat over SW4's root-port rows must give exactly one port. ge-0/0/1 is the
            ' link to SW3, whose priority of 0 beats SW2's 4096.
            Assert.Equal("ge-0/0/1", TestSupport.Sql("junos_switchsim", "select group_concat(ports) from tempstp where devname='SW4' and rootport"))
            ' SW3 without a row counts as 32768, so SW2 (4096) holds the designated port of their link.
            TestSupport.Sql("junos_switchsim", "delete from stp_details_pmt where dev_name='SW3'")
            Run(f, "show spanning-tree interface")
            ' Counts come back from SQLite as 64-bit integers, hence 1L. The row must be SW2's
            ' ge-0/0/1 with the designated flag.
            Assert.Equal(1L, TestSupport.Sql("junos_switchsim", "select count(*) from tempstp where devname='SW2' and ports='ge-0/0/1' and desport"))
            ' The root, SW1, has no MAC row.
            TestSupport.Sql("junos_switchsim", "delete from switch_macaddr where dev_name='SW1'")
            Run(f, "show spanning-tree interface")
            ' With its MAC row gone, SW1 is still the root: two of its tempstp rows carry the root
            ' flag.
            Assert.Equal(2L, TestSupport.Sql("junos_switchsim", "select count(*) from tempstp where devname='SW1' and rootswitch"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ATieOnTheLowestPriorityGoesToTheLowerMacOfTheTiedSwitches()
        Dim f = OpenConsole()
        Try
            ' SW2 and SW3 tie at 0; SW1 has the lowest MAC but priority 4096.
            TestSupport.Sql("junos_switchsim", "insert into stp_details_pmt(dev_num,dev_name,bridge_priority) values(1,'SW1',4096),(2,'SW2',0),(3,'SW3',0)")
            Run(f, "show spanning-tree interface")
            ' distinct collapses SW2's several port rows into one name, so the result names only
            ' the root.
            Assert.Equal("SW2", TestSupport.Sql("junos_switchsim", "select group_concat(distinct devname) from tempstp where rootswitch"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub PingTelnetAndQuitBack()
        Dim f = OpenConsole()
        Try
            ' Run returns only what was printed by the time it ends, the ping header. The echo
            ' lines are checked on the whole text after the prompt returns.
            Assert.Contains("PING 10.1.1.2:  56 data bytes", Run(f, "ping 10.1.1.2"))
            WaitForPrompt(f, "user@SW1>")
            Assert.Contains("64 bytes from 10.1.1.2", f.txtconsole.Text)
            Run(f, "telnet 10.1.1.2")
            ' A successful telnet switches the prompt to SW2's, so the wait watches for that
            ' prompt.
            WaitForPrompt(f, "user@SW2>")
            Assert.Contains("Connected to SW2.", f.txtconsole.Text)
            ' quit prints the closing line and returns to SW1's prompt.
            Assert.Contains("Connection closed.", Run(f, "quit"))
            Assert.EndsWith("user@SW1>", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub PingToAnAddressNotOnTheNetworkIsUnreachable()
        Dim f = OpenConsole()
        Try
            ' The message comes straight back from Run, and the prompt follows it with no ping
            ' animation to wait for.
            Assert.Contains("% Destination unreachable; gateway or host down", Run(f, "ping 10.1.1.9"))
            Assert.EndsWith("user@SW1>", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub SaveConfigAndLoadConfigButtons()
        Dim f = OpenConsole()
        ' The same path is given to both buttons, so the load reads back what the save wrote.
        Dim saved = Path.Combine(TestSupport.AppDir, "user_conf", "jsaved.jcf")
        Try
            Assert.Contains("Configuration saved successfully", TestSupport.WithFile(saved, Sub() f.cmdsaveconf.PerformClick()))
            ' Saving also writes a .tbl file with the same base name next to the .jcf file.
            Assert.True(File.Exists(Path.ChangeExtension(saved, "tbl")))
            TestSupport.Sql("junos_switchsim", "update interface_details_pmt set interface_ip='10.7.7.7' where interface_ip='10.1.1.1'")
            Assert.Contains("Configuration loaded successfully to the simulator", TestSupport.WithFile(saved, Sub() f.cmdloadconfig.PerformClick()))
            Assert.Matches("ge-0/0/0 +up +up +inet +10\.1\.1\.1", Run(f, "show interfaces terse"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ConfigurationModeCommands()
        Dim f = OpenConsole()
        Try
            Assert.Contains("[edit]", Run(f, "configure"))
            ' A blank line above the statement: the comment goes right above the statement.
            Dim cfg = Path.Combine(TestSupport.AppDir, "jconfig_tmp.jcf")
            Dim lines = File.ReadAllLines(cfg).ToList()
            ' A blank line is put right before the system block so the test can see where annotate
            ' puts its comment.
            lines.Insert(lines.IndexOf("     Begin system"), "")
            File.WriteAllLines(cfg, lines)
            Run(f, "annotate system ""core""")
            ' The four lines show the comment placed between the blank line and "Begin system",
            ' not above the blank line.
            Assert.Equal({"Begin SW1", "", "     ""core""", "     Begin system"}, File.ReadAllLines(cfg).Take(4).ToArray())
            Assert.Contains("[edit vlans]", Run(f, "edit vlans"))
            ' config_stmt.txt as a vlans set without a value line leaves it: it ends at the banner.
            File.WriteAllText(Path.Combine(TestSupport.AppDir, "config_stmt.txt"), "     vlans {" & vbCrLf)
            ' The ^ and $ anchors make the output exactly the echo, the banner and the prompt,
            ' with nothing printed for the vlans set.
            Assert.Matches("^show\r?\n\[edit vlans\]\r?\nuser@SW1#$", Run(f, "show"))
            ' "top set vlans" is "set vlans" at the top level, which lacks its value.
            Dim topset As String = ""
            ' Assert.Empty shows no message box was raised. The error appears only in the console
            ' text captured in topset.
            Assert.Empty(TestSupport.Messages(MsgBoxResult.Ok, Sub() topset = Run(f, "top set vlans")))
            Assert.Contains("Incomplete Command", topset)
            ' up from the vlans level returns to the top, shown by the [edit] banner.
            Assert.Contains("[edit]", Run(f, "up"))
            Assert.Contains("Incomplete Command", Run(f, "set vlans"))
            ' commit is accepted at this point even though the two set commands above were
            ' rejected.
            Assert.Contains("commit complete", Run(f, "commit"))
            Run(f, "save jtest")
            ' save writes the named file under the config folder with a .jcf extension.
            Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "config", "jtest.jcf")))
            Assert.Contains("load complete", Run(f, "load override jtest"))
            Assert.Contains("Delete everything under this level?", Run(f, "delete"))
            ' Answering no to the question leaves the configuration in place; the second delete
            ' asks again.
            Run(f, "no")
            Run(f, "delete")
            ' An empty line after the second delete still ends at the configuration-mode prompt.
            Assert.EndsWith("user@SW1#", Run(f, ""))
            ' The run prefix executes an operational command without leaving configuration mode.
            Assert.Contains("Default", Run(f, "run show vlans"))
            Run(f, "edit protocols")
            Assert.Contains("[edit]", Run(f, "exit"))
            ' The first exit goes from the protocols level to the top. The second leaves
            ' configuration mode, back to the > prompt.
            Assert.EndsWith("user@SW1>", Run(f, "exit"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ExitFromAnEditLevelAfterTheConsoleWasClearedGoesToTheTop()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            Run(f, "edit vlans")
            ' The user deletes everything above the prompt line, banners included.
            f.txtconsole.Select(0, f.txtconsole.Text.LastIndexOf(vbLf))
            Keys(f, "{DEL}")
            ' The caret is put at the end so the typed exit is appended to the remaining prompt
            ' line.
            f.txtconsole.Select(f.txtconsole.TextLength, 0)
            ' With the banners gone, exit still reaches the top level. The anchored pattern shows
            ' nothing else is left in the console.
            Assert.Matches("^exit\r?\n\[edit\]\r?\nuser@SW1#$", Run(f, "exit"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub HelpCompletionAndAnUnknownWord()
        Dim f = OpenConsole()
        Try
            ' '?' at an empty prompt lists the top-level commands, with their descriptions in
            ' columns.
            Keys(f, "?")
            Assert.Matches("configure +Manipulate software configuration information", f.txtconsole.Text)
            Keys(f, "show ?")
            Assert.Matches("spanning-tree +Show spanning tree information", f.txtconsole.Text)
            Run(f, "")
            Keys(f, "sh{TAB}")
            ' Tab completes "sh" to "show". TrimEnd removes a tab that Keys appends if the console
            ' leaves the key unhandled.
            Assert.EndsWith("user@SW1>show", f.txtconsole.Text.TrimEnd(ChrW(9)))
            ' The leading space joins "foo" onto the completed "show", so the command run is "show
            ' foo".
            Assert.Contains("syntax error", Run(f, " foo"))
            Keys(f, "{UP}")
            ' Up recalls the last command into the prompt line.
            Assert.EndsWith("user@SW1>show foo", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub HelpOnACompleteSixWordSetOffersCarriageReturn()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            Keys(f, "set protocols ospf area 0.0.0.0 stub no-summaries ?")
            ' The line is already complete, so help lists only carriage return, followed by the
            ' [edit] banner.
            Assert.Matches("Possible completions:\r?\ncarriage return\r?\n\[edit\]", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub DiagramSwitchesTheDeviceAndExitSavesTheWindow()
        Dim f = OpenConsole()
        Dim marker = Path.Combine(TestSupport.AppDir, "labs", "juniper_switchsim.txt")
        ' The marker file is written before the diagram opens. The exit button must delete it
        ' (asserted at the end).
        File.WriteAllText(marker, "")
        ' A 50 ms timer handles the diagram window from the message loop while the click on
        ' cmdnetwdgm is running. On the first tick that finds a frmNetdgm it acts once.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of frmNetdgm)().ToList()
                                   ' The timer stops as soon as a diagram is found, so later ticks
                                   ' do not pick a device again.
                                   t.Stop()
                                   ' Entry 1 of the device list is SW2, as the prompt asserted
                                   ' after the click shows.
                                   d.cboDevicelist.SelectedIndex = 1
                                   d.butselexit.PerformClick()
                               Next
                           End Sub
        t.Start()
        Try
            f.cmdnetwdgm.PerformClick()
        Finally
            t.Dispose()
        End Try
        Assert.EndsWith("user@SW2>", f.txtconsole.Text)
        Assert.Contains("System SW2", Run(f, "show version"))
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.cmdexit.PerformClick())
        Assert.True(f.IsDisposed)
        Assert.False(File.Exists(marker))
        ' The exit button also stores a window setting; a non-empty Max value shows that it was
        ' written.
        Assert.NotEqual("", GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Max", ""))
    End Sub

    <Fact>
    Public Sub AClickOnADeviceInTheDiagramSwitchesTheDevice()
        Dim f = OpenConsole()
        ' SW3's record in the lab's file: Panel, Panel3, left, top, width, height, SW3.
        Dim lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, "jdef_switchsim.tbl")).Select(Function(l) l.Trim()).ToList()
        ' The search for Panel3 starts at the <dev_coordinates> tag, so an earlier Panel3 line is
        ' skipped. The next four lines are left, top, width and height.
        Dim j = lines.IndexOf("Panel3", lines.IndexOf("<dev_coordinates>"))
        Dim area As New Rectangle(CInt(lines(j + 1)), CInt(lines(j + 2)), CInt(lines(j + 3)), CInt(lines(j + 4)))
        Dim blninside As Boolean
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of frmNetdgm)().ToList()
                                   t.Stop()
                                   ' blninside records whether the picture shows the whole device
                                   ' rectangle, so the click below lands on SW3. It is asserted
                                   ' after the diagram returns.
                                   blninside = New Rectangle(Point.Empty, d.picnetdgm.ClientSize).Contains(area)
                                   ' The click goes to the centre of the rectangle, using integer
                                   ' division. For example, left 100 and width 80 give x = 100 +
                                   ' 40 = 140.
                                   TestSupport.ClickAt(d.picnetdgm, area.X + area.Width \ 2, area.Y + area.Height \ 2)
                                   ' The diagram is closed here only if the click did not close it
                                   ' already.
                                   If d.Visible Then d.Close()
                               Next
                           End Sub
        t.Start()
        Try
            f.cmdnetwdgm.PerformClick()
            Assert.True(blninside)
            Assert.EndsWith("user@SW3>", f.txtconsole.Text)
        Finally
            t.Dispose()
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub LabAnswersFillTheProgressAndAreSaved()
        Dim f = OpenConsole()
        Try
            ' A second entry-class instance loads the lab into the console that is already open,
            ' as the lab chooser would.
            Dim lab As New clsjuniperswitchsim
            lab.getdatabase_path = TestSupport.AppDir
            lab.loadthelab("\labs\junos_hostname.jcf", "Setting the Host name")
            ' Enter is pressed again after the lab load, as it was at opening.
            Keys(f, "~")
            Run(f, "configure")
            TestSupport.Messages(MsgBoxResult.Ok, Sub() Run(f, "set system host-name Juniper1"))
            Run(f, "commit")
            ' All three answer rows of lab 1 are marked as answered after the commit.
            Assert.Equal(3L, TestSupport.Sql("junos_switchsim", "select count(*) from LabDemoConsole_Answers where labind=1 and userans=1"))
            Assert.True(CBool(TestSupport.Sql("junos_switchsim", "select labsuccess from Lab_DemoAnswers where labind=1 and devname='SW1'")))
            ' The saved file's name is the lab file's base name plus a suffix and the lab index 1.
            Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "user_conf", "junos_hostname_jdemo_1.jcf")))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingAResetLabClearsOnlyItsOwnResetFlag()
        Dim f = OpenConsole()
        Dim lab As New clsjuniperswitchsim
        lab.getdatabase_path = TestSupport.AppDir
        lab.loadthelab("\labs\junos_hostname.jcf", "Setting the Host name")
        ' A second lab is added so the check can show that only the loaded lab's flag is cleared.
        TestSupport.Sql("junos_switchsim", "insert into Lab_DemoExercises (labind, labname, labfile, labdesc) values (2, 'Other', '\labs\other.jcf', 'Other')")
        TestSupport.Sql("junos_switchsim", "update Lab_DemoExercises set lab_reset=1")
        CloseConsole(f)
        ' Ordering by labind makes "0,1" mean lab 1 was cleared and lab 2 kept its flag.
        Assert.Equal("0,1", TestSupport.Sql("junos_switchsim", "select group_concat(lab_reset) from (select lab_reset from Lab_DemoExercises order by labind)"))
    End Sub

    <Fact>
    Public Sub CompletingAResetLabClearsOnlyItsOwnResetFlag()
        Dim f = OpenConsole()
        Try
            Dim lab As New clsjuniperswitchsim
            lab.getdatabase_path = TestSupport.AppDir
            lab.loadthelab("\labs\junos_hostname.jcf", "Setting the Host name")
            TestSupport.Sql("junos_switchsim", "insert into Lab_DemoExercises (labind, labname, labfile, labdesc) values (2, 'Other', '\labs\other.jcf', 'Other')")
            TestSupport.Sql("junos_switchsim", "update Lab_DemoExercises set lab_reset=1")
            TestSupport.Sql("junos_switchsim", "update Lab_DemoAnswers set labsuccess=1")
            ' Form.OnActivated is protected, so it is invoked through reflection to run the
            ' console's activation handling. At this point every answer row is marked successful.
            GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
            Assert.Equal("0,1", TestSupport.Sql("junos_switchsim", "select group_concat(lab_reset) from (select lab_reset from Lab_DemoExercises order by labind)"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrefixesMatchAndAShortPrefixIsAmbiguous()
        Dim f = OpenConsole()
        Try
            ' Each word is a prefix: sh, int and ter resolve to show interfaces terse, whose
            ' header is asserted.
            Assert.Contains("Admin   Link", Run(f, "sh int ter"))
            ' "c" is a prefix of more than one command, so it is refused rather than completed.
            Assert.Contains("Ambigiuos Command", Run(f, "c"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ValuesAreChecked()
        Dim f = OpenConsole()
        Try
            ' An interface name that the device does not have is refused as a syntax error.
            Assert.Contains("syntax error", Run(f, "show interfaces xe-9/9/9"))
            ' An address with an octet above 255 is refused before any ping runs.
            Assert.Contains("syntax error", Run(f, "ping 999.1.1.1"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub CommitMovesTempToPermanentAndRollbackRestores()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            ' The first commit copies the interface table into the roll table; 72 is its row count
            ' in the reset data.
            Run(f, "commit")
            Assert.Equal(72L, TestSupport.Sql("junos_switchsim", "select count(*) from interface_details_roll"))
            TestSupport.Sql("junos_switchsim", "update interface_details_temp set interface_ip='10.5.5.5' where interface_name='ge-0/0/5' and dev_num=1")
            Run(f, "commit")
            Assert.Contains("rollback complete", Run(f, "rollback"))
            ' The rollback does not touch the permanent table, which keeps the committed 10.5.5.5.
            Assert.Equal("10.5.5.5", TestSupport.Sql("junos_switchsim", "select interface_ip from interface_details_pmt where interface_name='ge-0/0/5' and dev_num=1"))
            ' The working table is restored from the roll copy made at the first commit, where
            ' ge-0/0/5 held "UA".
            Assert.Equal("UA", TestSupport.Sql("junos_switchsim", "select interface_ip from interface_details_temp where interface_name='ge-0/0/5' and dev_num=1"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub TheDemoGateRefusesAThreeWordSet()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            Dim shown = TestSupport.Messages(MsgBoxResult.Ok, Sub() Run(f, "set system host-name SW9"))
            ' The refusal comes as a message box, and the console stays at the configuration
            ' prompt.
            Assert.Contains("You must have full version to run this Command", shown)
            Assert.EndsWith("user@SW1#", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub UpUpDownKeepsTheEarlierOutput()
        Dim f = OpenConsole()
        Try
            Run(f, "show version")
            Run(f, "show cli")
            ' After Up, Up, Down the line holds "show cli" again, and the earlier output above it
            ' is not removed.
            Keys(f, "{UP}{UP}{DOWN}")
            Assert.Contains("Press ""Enter"" to start", f.txtconsole.Text)
            Assert.Contains("model: EX3200-24P", f.txtconsole.Text)
            Assert.EndsWith("user@SW1>show cli", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingASectionKeepsTheBlockThatFollowsIt()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            ' vlans follows system in the working file; the default file has interfaces there.
            Dim lines As List(Of String) = Nothing
            ' Both the working file and the default file get the same vlans block before
            ' interfaces. lines keeps the second file's edited content for the assert.
            For Each name In {"jconfig_tmp.jcf", "jconfig_tmp1.jcf"}
                lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, name)).ToList()
                lines.InsertRange(lines.IndexOf("     Begin interfaces"), {"     Begin vlans", "          Begin v10", "               vlan-id = 10", "          End", "     End"})
                File.WriteAllLines(Path.Combine(TestSupport.AppDir, name), lines)
            Next
            Run(f, "edit system")
            Run(f, "delete")
            Run(f, "yes")
            ' After system is deleted, the default file is still exactly as edited, including the
            ' vlans block that follows system.
            Assert.Equal(lines, File.ReadAllLines(Path.Combine(TestSupport.AppDir, "jconfig_tmp1.jcf")))
            Assert.EndsWith("user@SW1#", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub ShowOspfDatabaseListsEachInterfaceUnderItsOwnArea()
        Dim f = OpenConsole()
        Try
            ' SW1: ge-0/0/0, ge-0/0/2 and ge-0/0/3 in area 1, ge-0/0/1 in area 0.
            For Each q In {"update interface_details_pmt set interface_ip='10.1.5.1' where interface_name='ge-0/0/2' and dev_num=1",
                           "update interface_details_pmt set interface_ip='10.1.6.1' where interface_name='ge-0/0/3' and dev_num=1",
                           "update interface_details_pmt set interface_protocol='o' where interface_name in ('ge-0/0/0','ge-0/0/1','ge-0/0/2','ge-0/0/3') and dev_num=1",
                           "insert into area_pmt(area_index,area_num,dev_num) values(1,1,1),(2,0,1)",
                           "insert into ospf_interfaces_pmt(ospf_index,interface_name,ref) values(1,'ge-0/0/0',1),(2,'ge-0/0/1',2),(3,'ge-0/0/2',1),(4,'ge-0/0/3',1)"}
                TestSupport.Sql("junos_switchsim", q)
            Next
            Assert.Matches("Area 0\.0\.0\.0\r?\nType .+\r?\nRouter +\*10\.1\.3\.2 .+\r?\n\r?\nOSPF link state database, Area 0\.0\.0\.1\r?\nType .+\r?\nRouter +\*10\.1\.1\.1 .+\r?\nRouter +\*10\.1\.5\.1 .+\r?\nRouter +\*10\.1\.6\.1 ", Run(f, "show ospf database"))
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingTheDeviceWorksWhenALaterDeviceHasAComment()
        Dim f = OpenConsole()
        Try
            Run(f, "configure")
            ' The comment makes the working file a line longer than the default file.
            Dim lines As List(Of String) = Nothing
            For Each name In {"jconfig_tmp.jcf", "jconfig_tmp1.jcf"}
                lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, name)).ToList()
                ' A comment line is put right after SW3's Begin line in both files.
                lines.Insert(lines.IndexOf("Begin SW3") + 1, "     ""core""")
                File.WriteAllLines(Path.Combine(TestSupport.AppDir, name), lines)
            Next
            Run(f, "delete")
            Run(f, "yes")
            ' Deleting the device leaves the default file exactly as edited, comment included.
            Assert.Equal(lines, File.ReadAllLines(Path.Combine(TestSupport.AppDir, "jconfig_tmp1.jcf")))
            Assert.EndsWith("user@SW1#", f.txtconsole.Text)
        Finally
            CloseConsole(f)
        End Try
    End Sub

    <Fact>
    Public Sub TelnetFollowsTheLinksToTheDestination()
        Dim f = OpenConsole()
        Try
            ' SW4 and SW5 are linked to each other only.
            For Each q In {"insert into dev_names values(4,'SW4'),(5,'SW5')",
                           "insert into interface_details_pmt(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,dev_num) values('ge-0/0/0','10.9.9.1',1,'24','SW5','ge-0/0/0','10.9.9.2','24',4),('ge-0/0/0','10.9.9.2',1,'24','SW4','ge-0/0/0','10.9.9.1','24',5)"}
                TestSupport.Sql("junos_switchsim", q)
            Next
            ' SW4 and SW5 have addresses but no link to SW1's network, so telnet to them is
            ' refused and the prompt stays SW1's.
            Assert.Contains("% Destination unreachable; gateway or host down", Run(f, "telnet 10.9.9.1"))
            Assert.EndsWith("user@SW1>", f.txtconsole.Text)
            ' SW3's end of its link to SW2 is no far end of a link of SW1, yet is reachable.
            Run(f, "telnet 10.1.2.2")
            WaitForPrompt(f, "user@SW3>")
            Assert.Contains("Connected to SW3.", f.txtconsole.Text)
            Run(f, "quit")
        Finally
            CloseConsole(f)
        End Try
    End Sub
End Class
