Imports System.IO
Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Xunit
Imports JuniperSwitchSimGUI

''' <summary>
''' The Juniper GUI simulator as the main program opens it behind the licence gate: its entry class,
''' its main window and the windows the main window opens.
''' </summary>
Public Class JuniperSwitchSimGUITests
    ''' <summary>
    ''' The lab title passed to loadthelab with the GUI lab file in the lab tests.
    ''' </summary>
    Private Const LabName As String = "Viewing a switch in the GUI"

    ''' <summary>Opens the simulator as frmciscojunosmain does: marker file, entry class, main window.</summary>
    Private Shared Function OpenSimulator() As JuniperSwitchSimForm
        TestSupport.ResetData()
        ' The marker file is created the way the main program creates it. Close releases the
        ' handle, so closing the main window can delete the file.
        File.Create(Path.Combine(TestSupport.AppDir, "labs", "juniper_switchsimgui.txt")).Close()
        Dim sim As New clsjuniperswitchgui
        sim.getdatabase_path = TestSupport.AppDir
        ' callingmainform runs inside Messages answered with Ok, so a message box raised while
        ' opening does not block the test.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() sim.callingmainform())
        Return Application.OpenForms.OfType(Of JuniperSwitchSimForm)().Last()
    End Function

    ''' <summary>Opens a window from the main window's tree; returns it and the messages shown.</summary>
    Private Shared Function OpenTask(ByVal main As JuniperSwitchSimForm, ByVal task As String, Optional ByVal code As String = "") As Form
        Dim frm As Form = Nothing
        ' procto_opentask returns the window it opened. The lambda stores it in frm, because
        ' Messages returns only the message texts.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() frm = main.procto_opentask(task, code))
        Return frm
    End Function

    Private Shared Function CloseWindow(ByVal frm As Form) As List(Of String)
        Return TestSupport.Messages(MsgBoxResult.Ok, Sub() frm.Close())
    End Function

    Private Shared Function Click(ByVal b As Button) As List(Of String)
        Return TestSupport.Messages(MsgBoxResult.Ok, Sub() b.PerformClick())
    End Function

    Private Shared Function Scalar(ByVal sql As String) As Object
        ' Every query in these tests runs against the junos_switchsim database.
        Return TestSupport.Sql("junos_switchsim", sql)
    End Function

    ''' <summary>
    ''' Unlike the console tests, this class opens a fresh display connection on every FocusOn call
    ''' and keeps none.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal revert As Integer, ByVal time As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11" (ByVal display As IntPtr) As Integer

    ''' <summary>
    ''' Gives the window the X input focus, as a user's click does (Xvfb has no window manager), so
    ''' that the keys the code sends itself (SendKeys) reach the console.
    ''' </summary>
    Private Shared Sub FocusOn(ByVal f As Form, ByVal c As Control)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(display, f.Handle, 1, IntPtr.Zero)
        XFlush(display)
        c.Focus()
        TestSupport.Pump()
    End Sub

    ''' <summary>A key as Mono's RichTextBox gets it from the window system (key down, char, key up).</summary>
    Private Shared Sub Key(ByVal c As Control, ByVal vk As Integer, ByVal ch As Integer)
        ' WndProc is protected, so it is reached through reflection on RichTextBox. The messages
        ' are WM_KEYDOWN, WM_CHAR and WM_KEYUP in that order.
        Dim wndproc As MethodInfo = GetType(RichTextBox).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each msg In {&H100, &H102, &H101}
            ' With ch = 0 the character message is skipped, so arrow and Delete keys send only
            ' down and up. Or evaluates both sides, which does not matter here.
            If msg <> &H102 Or ch <> 0 Then
                ' The word parameter carries the character for WM_CHAR and the virtual-key code
                ' for down and up.
                wndproc.Invoke(c, New Object() {Message.Create(c.Handle, msg, New IntPtr(If(msg = &H102, ch, vk)), IntPtr.Zero)})
            End If
        Next
        TestSupport.Pump()
    End Sub

    Private Shared Sub TypeKeys(ByVal c As Control, ByVal text As String)
        For Each ch As Char In text
            ' The virtual key is the upper-case character code, which is right for letters, digits
            ' and space. For example, 'a' sends key 65 with character 97.
            Key(c, AscW(Char.ToUpper(ch)), AscW(ch))
        Next
    End Sub

    Private Shared Sub TypeLine(ByVal c As Control, ByVal text As String)
        TypeKeys(c, text)
        ' Only the Enter runs inside Messages, since a command may raise a box. The texts are
        ' dropped here; tests that need them wrap TypeLine themselves.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() Key(c, Keys.Enter, 13))
    End Sub

    <Fact>
    Public Sub TheMainWindowOpensOnTheDefaultLabAndClosingItEndsTheSession()
        Dim main = OpenSimulator()
        Assert.True(main.Visible)
        ' The device list holds the three lab devices in order, and the first is selected as the
        ' system device.
        Assert.Equal({"SW1", "SW2", "SW3"}, main.cbocomumember.Items.Cast(Of String)().ToArray())
        Assert.Equal("SW1", system_device)
        Dim viewer = OpenTask(main, "CLI Viewer")
        CloseWindow(main)
        ' Closing the main window also disposes the child viewer it opened.
        Assert.True(viewer.IsDisposed)
        Assert.False(File.Exists(Path.Combine(TestSupport.AppDir, "labs", "juniper_switchsimgui.txt")))
        ' Closing ends the session: the marker file is gone and the shared connection is closed.
        Assert.Equal(ConnectionState.Closed, Connection.State)
    End Sub

    <Fact>
    Public Sub ChoosingADeviceSetsTheGlobalsTheWindowsRead()
        Dim main = OpenSimulator()
        ' Choosing a device updates the shared globals (name, index, model, prompt) that the task
        ' windows read.
        main.cbocomumember.SelectedItem = "SW3"
        Assert.Equal("SW3", system_device)
        Assert.Equal(2, dev_used_ind)
        Assert.Equal("EX3200-24T", device_cat)
        Assert.Equal("user@SW3>", cli_prompt)
        Dim info = CType(OpenTask(main, "System Identity"), frmsystemidentityinfo)
        Assert.Equal("SW3", info.lblhostname.Text)
        ' The tree is disabled while a task window is open and enabled again once it closes, as
        ' asserted below.
        Assert.False(main.trdevconf.Enabled)
        Click(info.butedit)
        Dim edit = Application.OpenForms.OfType(Of frmeditsystemidentity)().Single()
        Assert.Equal("SW3", edit.txthostname.Text)
        ' OK in the edit window gives only the full-version notice.
        Assert.Contains("You must have full version to run this feature", Click(edit.butok))
        CloseWindow(info)
        Assert.True(main.trdevconf.Enabled)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub TheCliTerminalPicksADeviceInTheDiagramAndRunsTypedCommands()
        Dim main = OpenSimulator()
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        Assert.NotNull(term.NetworkDiagramPicture.Image)
        ' SW2's record in the lab's file: Panel, Panel2, left, top, width, height, SW2.
        Dim lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, "jdef_switchsim.tbl")).Select(Function(l) l.Trim()).ToList()
        Dim j = lines.IndexOf("Panel2", lines.IndexOf("<dev_coordinates>"))
        Dim area As New Rectangle(CInt(lines(j + 1)), CInt(lines(j + 2)), CInt(lines(j + 3)), CInt(lines(j + 4)))
        ' The picture must show the whole rectangle, or the click at its centre could miss SW2.
        Assert.True(New Rectangle(Point.Empty, term.NetworkDiagramPicture.ClientSize).Contains(area))
        TestSupport.ClickAt(term.NetworkDiagramPicture, area.X + area.Width \ 2, area.Y + area.Height \ 2)
        Assert.Equal("SW2", user_device)
        FocusOn(term, term.txtconsole)
        TypeLine(term.txtconsole, "show vlans")
        Assert.Contains("Default", term.txtconsole.Text)
        Assert.EndsWith("user@SW2>", term.txtconsole.Text)
        ' strconsoleres1 holds the typed command together with SW2's prompt.
        Assert.Contains("user@SW2>show vlans", strconsoleres1)
        Scalar("insert into BGP_negdetails_pmt(group_name,type_name,peer_as,peer_address,dev_num) values('g1','external',4200000001,'10.1.1.2',2)")
        TypeLine(term.txtconsole, "show bgp summary")
        Assert.Matches("10\.1\.1\.2 +4200000001NA", term.txtconsole.Text)
        ' VLAN 10: SW2 and SW3 tie at 4096, SW1 (lowest MAC) has 8192; SW2 is the root. VLAN 20 has no VSTP.
        Scalar("insert into stp_details_pmt(dev_num,dev_name) values(1,'SW1'),(2,'SW2'),(3,'SW3')")
        Scalar("insert into vstp_details_pmt(dev_num,dev_name,vlan_id,bridge_priority) values(1,'SW1',10,8192),(2,'SW2',10,4096),(3,'SW3',10,4096)")
        Scalar("insert into vstp_details_temp select * from vstp_details_pmt")
        Scalar("insert into vlan_details_temp(vlan_id,vlan_name,dev_ref) values(10,'v10',2),(20,'v20',2)")
        ' n marks the end of the text so far, so each pattern sees only this command's output.
        Dim n = term.txtconsole.TextLength
        TypeLine(term.txtconsole, "show spanning-tree interface vlan-id 10")
        ' On VLAN 10 SW2 wins the 4096 tie by MAC, so its ge-0/0/0.0 forwards as designated.
        Assert.Matches("ge-0/0/0\.0 .+FWD +DESG", term.txtconsole.Text.Substring(n))
        n = term.txtconsole.TextLength
        TypeLine(term.txtconsole, "show spanning-tree interface vlan-id 20")
        Assert.Matches("ge-0/0/0\.0 .+BLK +DIS", term.txtconsole.Text.Substring(n))
        Scalar("insert into userlogin_info values('CoreSwitch01','10:00:00','10.1.1.1',2)")
        TypeLine(term.txtconsole, "show system users")
        Assert.Contains("CoreSwitch0110.1.1.1          10:00:00", term.txtconsole.Text)
        Scalar("insert into area_pmt(area_index,area_num,dev_num) values(1,1,2)")
        Scalar("insert into ospf_interfaces_pmt(ospf_index,interface_name,ref) values(1,'ge-0/0/0',1)")
        Scalar("update interface_details_pmt set interface_protocol='o' where interface_name='ge-0/0/0' and dev_num=2")
        TypeLine(term.txtconsole, "show ospf database")
        Assert.Contains("OSPF link state database, Area 0.0.0.1", term.txtconsole.Text)
        ' "show ?" is typed without Enter. The completions print, and the partial line is shown
        ' again after the prompt.
        TypeKeys(term.txtconsole, "show ?")
        Assert.Contains("Possible completions:", term.txtconsole.Text)
        Assert.EndsWith("user@SW2>show ", term.txtconsole.Text)
        ' Typing "version" and Enter finishes that line as "show version".
        TypeLine(term.txtconsole, "version")
        Assert.EndsWith("user@SW2>", term.txtconsole.Text)
        ' For the IPv6 ping only the return of the prompt is checked.
        TypeLine(term.txtconsole, "ping fe80:0:0:0:0:0:0:1")
        Assert.EndsWith("user@SW2>", term.txtconsole.Text)
        TypeKeys(term.txtconsole, "conf")
        Key(term.txtconsole, Keys.Tab, 9)
        ' Tab completes "conf" to "configure" in the line.
        Assert.EndsWith("user@SW2>configure", term.txtconsole.Text)
        TypeLine(term.txtconsole, "")
        ' The shared prompt global switches to "#" in configuration mode.
        Assert.Equal("#", prompt)
        ' A blank line above the statement: the comment goes right above the statement. The
        ' quote is raised as the key it is; TypeKeys would send its code as Page Down.
        Dim cfg = Path.Combine(TestSupport.AppDir, "jconfig_tmp.jcf")
        lines = File.ReadAllLines(cfg).ToList()
        ' The search starts at the selected device's Begin line, so the blank line goes before
        ' that device's system block.
        lines.Insert(lines.IndexOf("     Begin system", lines.IndexOf("Begin " & system_device)), "")
        File.WriteAllLines(cfg, lines)
        TypeKeys(term.txtconsole, "annotate system ")
        ' Key &HDE with character 34 types the quote.
        Key(term.txtconsole, &HDE, 34)
        TypeKeys(term.txtconsole, "core")
        Key(term.txtconsole, &HDE, 34)
        TypeLine(term.txtconsole, "")
        lines = File.ReadAllLines(cfg).ToList()
        ' The three lines after the device's Begin line are the blank line, the comment and the
        ' system block.
        Assert.Equal({"", "     ""core""", "     Begin system"}, lines.Skip(lines.IndexOf("Begin " & system_device) + 1).Take(3).ToArray())
        TypeLine(term.txtconsole, "edit vlans")
        ' config_stmt.txt as a vlans set without a value line leaves it: it ends at the banner.
        File.WriteAllText(Path.Combine(TestSupport.AppDir, "config_stmt.txt"), "     vlans {" & vbCrLf)
        TypeLine(term.txtconsole, "show")
        ' There is no ^ anchor, since the console still holds all earlier output.
        Assert.Matches("#show\r?\n\[edit vlans\]\r?\nuser@SW2#$", term.txtconsole.Text)
        Dim msgs = TestSupport.Messages(MsgBoxResult.Ok, Sub() TypeLine(term.txtconsole, "set system host-name X1"))
        Assert.Contains("You must have full version to run this Command", msgs)
        CloseWindow(term)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub TheCliViewerShowsTheDeviceConfiguration()
        Dim main = OpenSimulator()
        Dim viewer = CType(OpenTask(main, "CLI Viewer"), frmcliviewer)
        Assert.Contains("SW1", viewer.txtcliviewer.Text)
        CloseWindow(viewer)
        Dim cfg = Path.Combine(TestSupport.AppDir, "jconfig_pmt.jcf")
        Dim lines = File.ReadAllLines(cfg).ToList()
        ' An empty policy-options block is put right after SW1's Begin line in the permanent file
        ' before the viewer is reopened.
        lines.InsertRange(lines.IndexOf("Begin SW1") + 1, {"     Begin policy-options", "     End"})
        File.WriteAllLines(cfg, lines)
        Scalar("insert into BGP_details_pmt values(100,'1.1.1.1',1)")
        Scalar("insert into BGP_negdetails_pmt(group_name,type_name,peer_as,peer_address,dev_num) values('g1','internal',100,'10.1.1.2',1),('g2','external',200,'10.1.3.1',1)")
        Scalar("insert into gropus_pmt values(1,'r1','p1',1),(2,'r2','p2',1)")
        Scalar("update Device set Dev_Index=1 where Device_Name='SW1'")
        ' SW1 is selected again through procto_seldevice after the inserts, before the viewer
        ' reopens.
        main.procto_seldevice("SW1")
        viewer = CType(OpenTask(main, "CLI Viewer"), frmcliviewer)
        Assert.Contains("router-id 1.1.1.1", viewer.txtcliviewer.Text)
        ' The viewer prints BGP group g2 as a block: type, peer AS and neighbour.
        Assert.Matches("group g2\{\s+type external\s+peer-as 200\s+neighbor 10\.1\.3\.1\s+\}", viewer.txtcliviewer.Text)
        ' Group r1 ends with its export policy p1, then group r2 begins.
        Assert.Matches("export p1\s+\}\s+group r2\{", viewer.txtcliviewer.Text)
        CloseWindow(viewer)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub TheInterfaceWindowsShowTheDeviceInterfaces()
        Dim main = OpenSimulator()
        Dim conf = CType(OpenTask(main, "Interface Configuration"), frminterfaceconfiguration)
        Assert.True(conf.dginterface.Rows.Count > 1)
        ' A row is selected before Add, so the address window opens for that interface.
        conf.dginterface.Rows(0).Selected = True
        Click(conf.butadd)
        Dim ipconf = Application.OpenForms.OfType(Of frminterfaceipconfiguration)().Single()
        Assert.Contains("You must have full version to run this feature", Click(ipconf.butok))
        CloseWindow(conf)
        For Each code In {"ib", "it", "ipv6n", "poe", "vlan"}
            Dim info = CType(OpenTask(main, "Interface Information", code), frminterfaceinformation)
            ' The code is passed as the assert message, so a failure names the information mode
            ' that came back empty.
            Assert.True(info.txtintefaceinfo.Text <> "", code)
            CloseWindow(info)
        Next
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub TheStpVlanAndPoeWindowsShowTheDeviceAndGiveTheFullVersionNotice()
        Dim main = OpenSimulator()
        Dim stpinfo = CType(OpenTask(main, "STP Information"), frmstpinformation)
        Assert.NotEqual("", stpinfo.txtstpinfo.Text)
        CloseWindow(stpinfo)
        ' SW1 (0) is root; SW3 without a row counts as 32768, so SW2 (4096) holds the designated
        ' port of their link.
        Scalar("delete from stp_details_temp")
        Scalar("insert into stp_details_temp(dev_num,dev_name,bridge_priority) values(1,'SW1',0),(2,'SW2',4096)")
        CloseWindow(OpenTask(main, "STP Information"))
        ' One tempstp row of SW2, its ge-0/0/1 port, carries the designated flag.
        Assert.Equal(1L, Scalar("select count(*) from tempstp where devname='SW2' and ports='ge-0/0/1' and desport"))
        ' The root, SW1, has no MAC row.
        Scalar("delete from switch_macaddr where dev_name='SW1'")
        CloseWindow(OpenTask(main, "STP Information"))
        Assert.Equal(2L, Scalar("select count(*) from tempstp where devname='SW1' and rootswitch"))
        ' After the STP windows the shared prompt is still the operational ">".
        Assert.Equal(">", prompt)
        Dim vlan = CType(OpenTask(main, "VLAN Configuration"), frmvlanconfiguration)
        Assert.Contains("You must have full version to run this feature", Click(vlan.butok))
        Dim stp = CType(OpenTask(main, "STP Configuration"), StpConfigurationForm)
        Assert.True(stp.cboselinterface.Items.Count > 0)
        ' 32768 is accepted, so only the full-version notice comes back.
        stp.txtbridgepriority.Text = "32768"
        Assert.Contains("You must have full version to run this feature", Click(stp.butok))
        Dim poe = CType(OpenTask(main, "PoE Configuration"), frmpoeconfiguration)
        poe.txtmaxpower.Text = "15"
        Assert.Contains("You must have full version to run this feature", Click(poe.butok))
        Dim vstp = CType(OpenTask(main, "VSTP Configuration"), frmvstpconfiguration)
        vstp.rdoallvlan.Checked = True
        ' Choosing all VLANs with no VLAN rows gives the configure-the-vlan-first message instead
        ' of the notice.
        Assert.Contains("There is no vlan entry in the VLAN database, configure the vlan first", Click(vstp.butok))
        CloseWindow(main)
    End Sub

    <Theory>
    <InlineData("txtbridgepriority", "30000", "Invalid Bridge priority")>
    <InlineData("txthellotime", "11", "Invalid Hello-Time")>
    <InlineData("txtmaxage", "41", "Invalid Max-Age")>
    <InlineData("txtportpriority", "100", "Invalid Port Priority")>
    Public Sub AnInvalidStpFieldGetsItsMessageAndTheWindowStaysOpen(ByVal field As String, ByVal value As String, ByVal message As String)
        Dim main = OpenSimulator()
        Dim stp = CType(OpenTask(main, "STP Configuration"), StpConfigurationForm)
        ' The fields are non-public properties of the form, so each text box is fetched by name
        ' through reflection and filled with an out-of-range value.
        CType(GetType(StpConfigurationForm).GetProperty(field, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(stp), TextBox).Text = value
        ' Single makes sure exactly one message was shown, and that it starts with the expected
        ' text.
        Assert.StartsWith(message, Click(stp.butok).Single())
        Assert.False(stp.IsDisposed)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub VlanAndPoeFieldsAreChecked()
        Dim main = OpenSimulator()
        Dim vlan = CType(OpenTask(main, "VLAN Configuration"), frmvlanconfiguration)
        ' Add with an empty name is refused before the id is checked.
        Assert.Equal({"Enter the vlan name"}, Click(vlan.butadd))
        vlan.txtvlanname.Text = "v10"
        vlan.txtvlanid.Text = "5000"
        ' Ids 5000 and 0 are both refused with the same message.
        Assert.Equal({"Enter valid vlan-id"}, Click(vlan.butadd))
        vlan.txtvlanid.Text = "0"
        Assert.Equal({"Enter valid vlan-id"}, Click(vlan.butadd))
        For Each id In {"10", "20"}
            vlan.txtvlanname.Text = "v" & id
            vlan.txtvlanid.Text = id
            Click(vlan.butadd)
        Next
        Dim last = vlan.dgvlandet.Rows.Count - 1
        ' The current cell is moved to the row above, and the selection is cleared. Only the last
        ' row, v20, is then selected when Delete runs.
        vlan.dgvlandet.CurrentCell = vlan.dgvlandet.Rows(last - 1).Cells(0)
        vlan.dgvlandet.ClearSelection()
        vlan.dgvlandet.Rows(last).Selected = True
        Click(vlan.butdelete)
        ' After the delete, v10 is the last row, so only v20 was removed.
        Assert.Equal("v10", vlan.dgvlandet.Rows(vlan.dgvlandet.Rows.Count - 1).Cells(1).Value)
        CloseWindow(vlan)
        Dim poe = CType(OpenTask(main, "PoE Configuration"), frmpoeconfiguration)
        poe.txtmaxpower.Text = "20"
        ' A maximum power of 20 is refused with a single message.
        Assert.StartsWith("Invalid Maximum-Power", Click(poe.butok).Single())
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub TheMe0RowShowsTheAddressOfMe0AndNotOfALaterInterface()
        Dim main = OpenSimulator()
        main.cbocomumember.SelectedItem = "SW3"
        Dim cfg = Path.Combine(TestSupport.AppDir, "jconfig_pmt.jcf")
        Dim lines = File.ReadAllLines(cfg).ToList()
        ' Under SW3 the permanent file gets me0 followed by ge-0/0/1, each with its own address.
        lines.InsertRange(lines.IndexOf("Begin SW3") + 1, {"     Begin interfaces", "          Begin me0", "               address = 10.0.0.1/24", "          End", "          Begin ge-0/0/1", "               address = 192.168.1.1/24", "          End", "     End"})
        File.WriteAllLines(cfg, lines)
        Dim conf = CType(OpenTask(main, "Interface Configuration"), frminterfaceconfiguration)
        Dim me0 = conf.dginterface.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "me0")
        ' The me0 row's address column (index 3) holds me0's address, not ge-0/0/1's.
        Assert.Equal("10.0.0.1/24", me0.Cells(3).Value)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub AGuiLabLoadsAndItsGradedAnswersShowInTheProgress()
        Dim main = OpenSimulator()
        Dim sim As New clsjuniperswitchgui
        ' loadthelab runs on a new entry-class instance with no data path set, and it sets lab
        ' index 1.
        sim.loadthelab("\labs\jgui_showcommands.jcf", LabName)
        Assert.Equal(1, gintlabind)
        Assert.True(main.lbllabprogress.Visible)
        CloseWindow(OpenTask(main, "CLI Viewer"))
        ' Viewing the CLI viewer and the interface terse information answers SW1's two items,
        ' shown as 2/2.
        CloseWindow(OpenTask(main, "Interface Information", "it"))
        Assert.True(Scalar("select labsuccess from Lab_DemoGUIAnswers where labind=1 and devname='SW1'"))
        Assert.Contains("SW1: 2/2", main.lbllabprogress.Text)
        main.cbocomumember.SelectedItem = "SW2"
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        TypeLine(term.txtconsole, "")
        ' show vlans typed on SW2's terminal answers the last item, and the progress reads
        ' completed.
        TypeLine(term.txtconsole, "show vlans")
        CloseWindow(term)
        Assert.Contains("Lab completed", main.lbllabprogress.Text)
        Assert.Equal(main.ProgressBar1.Maximum, main.ProgressBar1.Value)
        CloseWindow(main)
        ' Closing the main window marks the lab completed and saves the user's file under the
        ' lab's name.
        Assert.True(Scalar("select lab_completed from Lab_DemoGUIExercises where labind=1"))
        Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "user_conf", "jgui_showcommands_jguidemo_1.jcf")))
    End Sub

    <Fact>
    Public Sub ClosingAResetLabClearsOnlyItsOwnResetFlag()
        Dim main = OpenSimulator()
        Dim sim As New clsjuniperswitchgui
        sim.loadthelab("\labs\jgui_showcommands.jcf", LabName)
        Scalar("insert into Lab_DemoGUIExercises (labind, labname, labfile, labdesc) values (2, 'Other', '\labs\other.jcf', 'Other')")
        Scalar("update Lab_DemoGUIExercises set lab_reset=1")
        CloseWindow(main)
        ' Ordering by labind makes "0,1" mean only the loaded lab's flag was cleared.
        Assert.Equal("0,1", Scalar("select group_concat(lab_reset) from (select lab_reset from Lab_DemoGUIExercises order by labind)"))
    End Sub

    <Fact>
    Public Sub TheCliTerminalUpUpDownKeepsTheEarlierOutput()
        Dim main = OpenSimulator()
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        FocusOn(term, term.txtconsole)
        TypeLine(term.txtconsole, "")
        TypeLine(term.txtconsole, "show version")
        TypeLine(term.txtconsole, "show vlans")
        ' Arrow keys are sent with character 0, so only key down and key up reach the box.
        Key(term.txtconsole, Keys.Up, 0)
        Key(term.txtconsole, Keys.Up, 0)
        Key(term.txtconsole, Keys.Down, 0)
        Assert.Contains("Default", term.txtconsole.Text)
        Assert.EndsWith("user@SW1>show vlans", term.txtconsole.Text)
        CloseWindow(term)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub Ipv6NeighborsShowsTheTableOfTheDevice()
        Dim main = OpenSimulator()
        ' The second row refers to another device (ref 2), so only SW1's entry may appear.
        Scalar("insert into IPV6_Info_pmt (int_name, ip_fulladd, mac_addr, ref) values ('ge-0/0/1', '2001:db8::1', '00:19:e2:50:3f:a1', 1), ('ge-0/0/2', '2001:db8::2', '00:19:e2:50:3f:b2', 2)")
        Dim info = CType(OpenTask(main, "Interface Information", "ipv6n"), frminterfaceinformation)
        Assert.StartsWith("Ipv6 Address", info.txtintefaceinfo.Text)
        ' The entry shows its address, MAC, a Stale state and its interface.
        Assert.Matches("2001:db8::1 +00:19:e2:50:3f:a1 +Stale .+ge-0/0/1", info.txtintefaceinfo.Text)
        Assert.DoesNotContain("2001:db8::2", info.txtintefaceinfo.Text)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub ExitFromAnEditLevelAfterTheConsoleWasClearedGoesToTheTop()
        Dim main = OpenSimulator()
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        FocusOn(term, term.txtconsole)
        TypeLine(term.txtconsole, "")
        TypeLine(term.txtconsole, "configure")
        TypeLine(term.txtconsole, "edit vlans")
        ' The user deletes everything above the prompt line, banners included.
        term.txtconsole.Select(0, term.txtconsole.Text.LastIndexOf(vbLf))
        ' Delete is sent with character 0 and removes the selection.
        Key(term.txtconsole, Keys.Delete, 0)
        term.txtconsole.Select(term.txtconsole.TextLength, 0)
        TypeLine(term.txtconsole, "exit")
        ' The shared banner global is back at the top level.
        Assert.Equal("[edit]", cmd_banner)
        Assert.Matches("exit\n\[edit\]\r?\nuser@SW1#$", term.txtconsole.Text)
        CloseWindow(term)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub DeletingAnInterfaceKeepsTheBlockThatFollowsIt()
        Dim main = OpenSimulator()
        Dim conf = CType(OpenTask(main, "Interface Configuration"), frminterfaceconfiguration)
        ' me0 follows ge-0/0/0 in the working file; the default file has ge-0/0/1 there.
        Dim cfg = Path.Combine(TestSupport.AppDir, "jconfig_tmp1.jcf")
        Dim lines = File.ReadAllLines(cfg).ToList()
        ' The search starts at SW1's Begin line, so ge0 is SW1's ge-0/0/0.
        Dim ge0 = lines.IndexOf("          Begin ge-0/0/0", lines.IndexOf("Begin SW1"))
        ' me0 is put right after ge-0/0/0's three-line block in the default file.
        lines.InsertRange(ge0 + 3, {"          Begin me0", "               speed = 1g", "          End"})
        File.WriteAllLines(cfg, lines)
        For Each r As DataGridViewRow In conf.dginterface.Rows
            ' Only the ge-0/0/0 row is left selected before Delete.
            r.Selected = CStr(r.Cells(0).Value) = "ge-0/0/0"
        Next
        Click(conf.butdelete)
        lines = File.ReadAllLines(cfg).ToList()
        ' After the delete, the default file still has me0 at the same index.
        Assert.Equal("          Begin me0", lines(ge0 + 3))
        ' SW1's section, everything before Begin SW2, still has exactly one ge-0/0/1 block.
        Assert.Equal(1, lines.Take(lines.IndexOf("Begin SW2")).Count(Function(l) l = "          Begin ge-0/0/1"))
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub DeletingTheDeviceWorksWhenALaterDeviceHasAComment()
        Dim main = OpenSimulator()
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        FocusOn(term, term.txtconsole)
        TypeLine(term.txtconsole, "")
        TypeLine(term.txtconsole, "configure")
        ' The comment makes the working file a line longer than the default file.
        Dim lines As List(Of String) = Nothing
        For Each name In {"jconfig_tmp.jcf", "jconfig_tmp1.jcf"}
            lines = File.ReadAllLines(Path.Combine(TestSupport.AppDir, name)).ToList()
            ' A comment line is put after SW3's Begin line in both files, as in the console test.
            lines.Insert(lines.IndexOf("Begin SW3") + 1, "     ""core""")
            File.WriteAllLines(Path.Combine(TestSupport.AppDir, name), lines)
        Next
        TypeLine(term.txtconsole, "delete")
        TypeLine(term.txtconsole, "yes")
        ' lines is the default file as edited, and the delete leaves that file unchanged.
        Assert.Equal(lines, File.ReadAllLines(Path.Combine(TestSupport.AppDir, "jconfig_tmp1.jcf")))
        Assert.EndsWith("user@SW1#", term.txtconsole.Text)
        CloseWindow(term)
        CloseWindow(main)
    End Sub

    <Fact>
    Public Sub ShowOspfDatabaseListsEachInterfaceUnderItsOwnArea()
        Dim main = OpenSimulator()
        main.cbocomumember.SelectedItem = "SW2"
        Dim term = CType(OpenTask(main, "CLI Terminal"), frmcliterminal)
        FocusOn(term, term.txtconsole)
        TypeLine(term.txtconsole, "")
        ' SW2: ge-0/0/0, ge-0/0/2 and ge-0/0/3 in area 1, ge-0/0/1 in area 0.
        Scalar("update interface_details_pmt set interface_ip='10.1.5.1' where interface_name='ge-0/0/2' and dev_num=2")
        Scalar("update interface_details_pmt set interface_ip='10.1.6.1' where interface_name='ge-0/0/3' and dev_num=2")
        Scalar("update interface_details_pmt set interface_protocol='o' where interface_name in ('ge-0/0/0','ge-0/0/1','ge-0/0/2','ge-0/0/3') and dev_num=2")
        Scalar("insert into area_pmt(area_index,area_num,dev_num) values(1,1,2),(2,0,2)")
        Scalar("insert into ospf_interfaces_pmt(ospf_index,interface_name,ref) values(1,'ge-0/0/0',1),(2,'ge-0/0/1',2),(3,'ge-0/0/2',1),(4,'ge-0/0/3',1)")
        ' n marks the text before the command, so the pattern sees only the database output.
        Dim n = term.txtconsole.TextLength
        TypeLine(term.txtconsole, "show ospf database")
        Assert.Matches("Area 0\.0\.0\.0\r?\nType .+\r?\nRouter +\*10\.1\.2\.1 .+\r?\n\r?\nOSPF link state database, Area 0\.0\.0\.1\r?\nType .+\r?\nRouter +\*10\.1\.1\.2 .+\r?\nRouter +\*10\.1\.5\.1 .+\r?\nRouter +\*10\.1\.6\.1 ", term.txtconsole.Text.Substring(n))
        CloseWindow(term)
        CloseWindow(main)
    End Sub
End Class
