Imports System.IO
Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Xunit
Imports CiscoSwitchGUI

''' <summary>
''' The Cisco GUI simulator, opened through its entry class as the main window does.
''' </summary>
Public Class CiscoSwitchGUITests
    Private Const LabPath As String = "\labs\gui_hostname.exp"
    Private Const LabName As String = "Hostname and Banner"

    Private Shared Function Marker() As String
        Return Path.Combine(TestSupport.AppDir, "labs", "cisco_switchsimgui.txt")
    End Function

    Private Shared Function Scalar(sql As String) As Object
        Return TestSupport.Sql("switch_simulator_db", sql)
    End Function

    Private Shared Function Num(sql As String) As Integer
        Return Convert.ToInt32(Scalar(sql))
    End Function

    Private Shared Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            TestSupport.Messages(MsgBoxResult.Ok, Sub() f.Dispose())
        Next
        blnisfrunning = False : blnbutendis = False : gblnconsole = False : gblnaddnetclose = False
    End Sub

    ''' <summary>Fresh data and the window opened as frmciscojunosmain opens it, optionally with the GUI lab.</summary>
    Private Shared Function OpenGui(Optional withlab As Boolean = False) As CiscoSwitchSimForm
        CloseAll()
        TestSupport.ResetData()
        File.WriteAllText(Marker(), "")
        Dim sim As New clsciscoswitchgui
        sim.getdatabase_path = TestSupport.AppDir
        TestSupport.Messages(MsgBoxResult.Ok, Sub() sim.callingmainform())
        If withlab Then sim.loadthelab(LabPath, LabName)
        Dim f = Application.OpenForms.OfType(Of CiscoSwitchSimForm)().Single()
        ChooseDevice(f, "SW1")
        Return f
    End Function

    Private Shared Sub ChooseDevice(f As CiscoSwitchSimForm, devname As String)
        Activate(f)
        f.cbocomumember.SelectedItem = Scalar("select " & devname & " from switchvariables where Config_Variable='hostname'")
        f.butconfigure.PerformClick()
    End Sub

    Private Shared Sub Activate(f As Form)
        f.GetType().GetMethod("On" & "Activated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks a task node and returns the dialog it opened, if any.</summary>
    Private Shared Function ClickTask(f As CiscoSwitchSimForm, text As String) As Form
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        TestSupport.Messages(MsgBoxResult.Ok, Sub() ClickNode(f, text))
        Return Application.OpenForms.Cast(Of Form)().Except(before).SingleOrDefault()
    End Function

    Private Shared Sub ClickNode(f As CiscoSwitchSimForm, text As String)
        Dim node = f.trdevconf.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = text)
        Dim m = GetType(CiscoSwitchSimForm).GetMethod("trdevconf_NodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(f, {f.trdevconf, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0)})
    End Sub

    <Fact>
    Public Sub LoadShowsDateDevicesAndNoLabStrip()
        Dim f = OpenGui()
        Assert.Contains(CStr(Now.Year), f.lbldate.Text)
        Assert.Equal("[SELECT]", f.cbocomumember.Items(0))
        Assert.Equal(Num("select count(*) from device") + 1, f.cbocomumember.Items.Count)
        Assert.False(f.lbllabsteps.Visible)
        CloseAll()
    End Sub

    <Fact>
    Public Sub ChoosingADeviceAndConfigureEnablesTheTree()
        Dim f = OpenGui()
        Assert.Equal("SW1", deviceused)
        Assert.Equal(2, dev_used_ind)
        Assert.True(f.trdevconf.Enabled)
        Assert.Null(ClickTask(f, "Static Routing"))
        CloseAll()
    End Sub

    <Theory>
    <InlineData("Interface and Connections", "frminterfacesandconnections")>
    <InlineData("Dynamic Routing", "frmdynamicrouting")>
    <InlineData("Ping and Traceroute", "frmtestconnectivity")>
    <InlineData("IOS show commands", "frmiosshowcommands")>
    <InlineData("Router/Switch Options", "frmadditionaltask")>
    <InlineData("Switch Fundamentals", "frmswitchfundamentals")>
    <InlineData("STP", "frmstpconfiguration")>
    <InlineData("VLAN Database", "frmvlanconfiguration")>
    <InlineData("PVSTP", "frmvstpconfiguration")>
    Public Sub ATaskOpensItsDialogAndClosingGivesTheTreeBack(task As String, dialog As String)
        Dim f = OpenGui()
        Dim d = ClickTask(f, task)
        Assert.Equal(dialog, d.Name)
        Assert.False(f.trdevconf.Enabled)
        TestSupport.Messages(MsgBoxResult.Ok, Sub() d.Close())
        Activate(f)
        Assert.True(f.trdevconf.Enabled)
        CloseAll()
    End Sub

    <Fact>
    Public Sub InterfaceAndConnectionsOpensTheFeatureEditOfTheChosenInterface()
        Dim f = OpenGui()
        Dim d = CType(ClickTask(f, "Interface and Connections"), frminterfacesandconnections)
        d.dginterfaces.Rows(1).Selected = True
        d.butedit.PerformClick()
        Dim edit = Application.OpenForms.OfType(Of frminterfacefeatureedit)().Single()
        Assert.EndsWith("FastEthernet0/2", edit.Text)
        Assert.False(d.butedit.Enabled)
        TestSupport.Messages(MsgBoxResult.Ok, Sub() edit.Close())
        CloseAll()
    End Sub

    <Fact>
    Public Sub RouterSwitchOptionsSetsHostnameAndBannerAndGradesTheLab()
        Dim f = OpenGui(True)
        Assert.True(f.lbllabsteps.Visible)
        CType(ClickTask(f, "Router/Switch Options"), frmadditionaltask).butdevproperties.PerformClick()
        Dim p = Application.OpenForms.OfType(Of frmdevproperties)().Single()
        p.txthostname.Text = "GuiSW"
        p.txtbanner.Text = "Welcome"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() p.butsave.PerformClick())
        Assert.Equal("Welcome", Scalar("select SW1 from switchvariables where Config_Variable='banner'"))
        TestSupport.Messages(MsgBoxResult.Ok, Sub() p.butdevclose.PerformClick())
        Assert.Equal("GuiSW", Scalar("select SW1 from switchvariables where Config_Variable='hostname'"))
        Assert.Equal(2, Num("select count(*) from LabDemoGUI_CorAnswers where labind=1 and userans=1"))
        Dim msgs = TestSupport.Messages(MsgBoxResult.Ok, Sub() ClickTask(f, "Save Running config to PC"))
        Assert.Contains("Configuration has been saved to NVRAM", msgs)
        Assert.Equal(1, Num("select labsuccess from Lab_DemoGUIAnswers where labind=1"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub AnInvalidHostnameGetsTheMessage()
        Dim f = OpenGui()
        CType(ClickTask(f, "Router/Switch Options"), frmadditionaltask).butdevproperties.PerformClick()
        Dim p = Application.OpenForms.OfType(Of frmdevproperties)().Single()
        p.txthostname.Text = "SW-1"
        Dim msgs = TestSupport.Messages(MsgBoxResult.Ok, Sub() p.butdevclose.PerformClick())
        Assert.Contains(msgs, Function(m) m.StartsWith("Enter the valid hostname"))
        CloseAll()
    End Sub

    <Theory>
    <InlineData("RIP", "rip#10.0.0.0")>
    <InlineData("EIGRP", "eigrp#0#10.0.0.0")>
    <InlineData("OSPF", "ospf#0#10.0.0.0#0.0.0.255#0")>
    <InlineData("BGP", "bgp#0#10.0.0.0")>
    Public Sub AddNetworkSendsTheCommandsAndGradesTheTag(protocol As String, tag As String)
        Dim f = OpenGui(True)
        Scalar("insert into LabDemoGUI_CorAnswers (ansind, devname, labind, corans) values (9, 'SW1', 1, '" & tag & "')")
        Dim a As New frmaddnetwork(protocol, 0)
        a.Show()
        a.txtipadd1.Text = "10" : a.txtipadd2.Text = "0" : a.txtipadd3.Text = "0" : a.txtipadd4.Text = "0"
        a.WildcardOctet1Box.Text = "0" : a.WildcardOctet2Box.Text = "0" : a.WildcardOctet3Box.Text = "0" : a.WildcardOctet4Box.Text = "255"
        a.txtospfarea.Text = "0"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() a.butok.PerformClick())
        Assert.Equal(1, Num("select userans from LabDemoGUI_CorAnswers where ansind=9"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub PingChecksTheAddressAndShowsTheResponse()
        Dim f = OpenGui()
        Dim d = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        d.txtdestination.Text = "300.1.1.1"
        Assert.Contains("Enter the valid ip address or Destination host name", TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butping.PerformClick()))
        d.txtdestination.Text = ""
        Assert.Contains("Enter destination IP address or hostname", TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butping.PerformClick()))
        d.txtdestination.Text = "192.168.1.1"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butping.PerformClick())
        Assert.NotEqual("", d.txtpingresponse.Text)
        d.txtdestination.Text = "nohost"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() d.buttraceroute.PerformClick())
        Assert.NotEqual("", d.txtpingresponse.Text)
        CloseAll()
    End Sub

    <Fact>
    Public Sub IosShowCommandsShowTheOutput()
        Dim f = OpenGui()
        Dim d = CType(ClickTask(f, "IOS show commands"), frmiosshowcommands)
        d.cboshowcmd.SelectedItem = "show version"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butshowcmd.PerformClick())
        Assert.StartsWith(device & "#", d.txtshowcmd.Text)
        Assert.True(d.txtshowcmd.Text.Length > device.Length + 3)
        ' The VLAN list stays in view and a missing VLAN is asked for.
        d.cboshowcmd.SelectedItem = "show spanning-tree vlan"
        Assert.Contains("select vlan number", TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butshowcmd.PerformClick()))
        Assert.True(d.cbointport.Visible)
        CloseAll()
    End Sub

    ''' <summary>Clicks Traceroute for dest in the open Ping and Traceroute window and returns its answer.</summary>
    Private Shared Function Traced(p As frmtestconnectivity, dest As String) As String
        p.txtdestination.Text = dest
        TestSupport.Messages(MsgBoxResult.Ok, Sub() p.buttraceroute.PerformClick())
        Return p.txtpingresponse.Text
    End Function

    <Fact>
    Public Sub ATraceByNameThroughAnotherRouterOpensWithThePingOfTheRouterItLookedUp()
        Dim f = OpenGui()
        ' SW3 is served by R2, which links to R1 and to R3; SW2 hangs off R3.
        Scalar("insert into device values (1, '2621XM', 'R2'), (1, '2621XM', 'R3')")
        Scalar("insert into switch_dev values (5, 'R2'), (6, 'R3')")
        Scalar("update switch_ip set nw_protocol='r' where ref=4")
        Scalar("insert into switch_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, nw_protocol, ref) values " &
               "('Serial0/0', '10.0.0.1', '255.255.255.0', 'R2', 'Serial0/0', '10.0.0.2', '255.255.255.0', 1, 'r', 4), " &
               "('Serial0/0', '10.0.0.2', '255.255.255.0', 'R1', 'Serial0/0', '10.0.0.1', '255.255.255.0', 1, 'r', 5), " &
               "('Serial0/1', '10.0.4.1', '255.255.255.0', 'R3', 'Serial0/0', '10.0.4.2', '255.255.255.0', 1, 'r', 5), " &
               "('Serial0/0', '10.0.4.2', '255.255.255.0', 'R2', 'Serial0/1', '10.0.4.1', '255.255.255.0', 1, 'r', 6), " &
               "('FastEthernet0/0', '10.0.5.1', '255.255.255.0', 'SW2', 'FastEthernet0/1', 'UA', 'UA', 1, 'r', 6)")
        Scalar("update switchvariables set SW2='10.0.5.2' where Config_Variable='FastEthernet1_ip_address'")
        Scalar("update eth_iplist set master_ip='10.0.5.1', sub_ip='10.0.5.2' where sub_ip='192.168.1.3'")
        Scalar("update sw_riplist set mast_dev='R3', mast_ip='10.0.5.1', mast_int='FastEthernet0/0' where sub_dev='SW2'")
        Scalar("update sw_riplist set mast_dev='R2', mast_ip='10.0.3.1', mast_int='FastEthernet0/0' where sub_dev='SW3'")
        Scalar("alter table switchvariables add column R2 TEXT default 'UA'")
        Scalar("alter table switchvariables add column R3 TEXT default 'UA'")
        Scalar("update switchvariables set R2='R2', R3='R3' where Config_Variable='hostname'")
        ChooseDevice(f, "SW3")
        Dim p = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        Const Ping As String = "Sending 5,100-byte ICMP Echos to  192.168.1.1 ,"
        Dim strtrace As String = Traced(p, "R3")
        Assert.Contains(Ping, strtrace)
        Assert.Contains("Tracing route to  10.0.4.2", strtrace)
        strtrace = Traced(p, "SW2")
        Assert.Contains(Ping, strtrace)
        Assert.Contains("Tracing route to  10.0.5.2", strtrace)
        ' R2 answers for itself, without the ping, and the next trace has it again.
        Assert.DoesNotContain("Sending", Traced(p, "R2"))
        Assert.Contains(Ping, Traced(p, "10.0.5.2"))
        Assert.Contains(Ping, Traced(p, "SW2"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub ATraceFromASwitchWithTwoRoutersNamesTheTargetWhenTheFirstRouterFails()
        Dim f = OpenGui()
        ' SW1 reaches SW2 through R1, whose interface is shut, and through R2 on the same segment.
        Scalar("insert into device values (1, '2621XM', 'R2')")
        Scalar("insert into switch_dev values (5, 'R2')")
        Scalar("insert into switch_ip (int_name, ip, mask, next_hop_devname, int_status, ref) values ('FastEthernet0/0', '192.168.1.5', '255.255.255.0', 'SW1', 1, 5)")
        Scalar("insert into eth_iplist values ('192.168.1.5', '192.168.1.3')")
        Scalar("insert into sw_riplist values ('SW1', '192.168.1.5', 'FastEthernet0/0', 'R2')")
        Scalar("update switch_ip set int_status=0 where ip='192.168.1.1'")
        Dim p = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        Assert.EndsWith("Tracing route to  192.168.1.3 1000 msec 8 msec 4 msec", Traced(p, "SW2"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub AnOspfTraceTakesThePathWithTheLowerOspfMetric()
        Dim f = OpenGui()
        ' R1 reaches R3 directly over 10.0.6.0 (OSPF metric 10) and through R2 (metrics 50 + 50).
        Scalar("insert into device values (1, '2621XM', 'R2'), (1, '2621XM', 'R3')")
        Scalar("insert into switch_dev values (5, 'R2'), (6, 'R3')")
        Scalar("insert into switch_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, ref) values " &
               "('Serial0/0', '10.0.0.1', '255.255.255.0', 'R2', 'Serial0/0', '10.0.0.2', '255.255.255.0', 1, 4), " &
               "('Serial0/0', '10.0.0.2', '255.255.255.0', 'R1', 'Serial0/0', '10.0.0.1', '255.255.255.0', 1, 5), " &
               "('Serial0/1', '10.0.4.1', '255.255.255.0', 'R3', 'Serial0/0', '10.0.4.2', '255.255.255.0', 1, 5), " &
               "('Serial0/0', '10.0.4.2', '255.255.255.0', 'R2', 'Serial0/1', '10.0.4.1', '255.255.255.0', 1, 6), " &
               "('Serial0/1', '10.0.6.1', '255.255.255.0', 'R3', 'Serial0/1', '10.0.6.2', '255.255.255.0', 1, 4), " &
               "('Serial0/1', '10.0.6.2', '255.255.255.0', 'R1', 'Serial0/1', '10.0.6.1', '255.255.255.0', 1, 6)")
        Scalar("update switch_ip set nw_protocol='d' where ref >= 4")
        Scalar("insert into ospf_dev (dev_no, dev_name, virtual_link) select dev_no, dev_name, '0' from switch_dev where dev_no >= 4")
        Scalar("insert into ospf_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, nw_protocol, ref, metric) " &
               "select int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, 'o', ref, case ip when '10.0.6.1' then 10 else 50 end from switch_ip where ref >= 4")
        ChooseDevice(f, "R1")
        Dim p = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        Assert.StartsWith(vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  10.0.6.1 ", Traced(p, "10.0.4.2"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub APingFromARouterTriesEachOnwardInterfaceOfAFartherRouter()
        Dim f = OpenGui()
        ' R1 - R2 - R3. R3 goes on to R4, which holds 10.0.9.1, and to 10.0.3.2, which no device holds.
        Scalar("insert into device values (1, '2621XM', 'R2'), (1, '2621XM', 'R3'), (1, '2621XM', 'R4')")
        Scalar("insert into switch_dev values (5, 'R2'), (6, 'R3'), (7, 'R4')")
        Scalar("update switch_ip set nw_protocol='r' where ref=4")
        Scalar("insert into switch_ip (int_name, ip, mask, next_hop_devname, next_hop_intname, next_hopip, next_hopmask, int_status, nw_protocol, ref) values " &
               "('Serial0/0', '10.0.0.1', '255.255.255.0', 'R2', 'Serial0/0', '10.0.0.2', '255.255.255.0', 1, 'r', 4), " &
               "('Serial0/0', '10.0.0.2', '255.255.255.0', 'R1', 'Serial0/0', '10.0.0.1', '255.255.255.0', 1, 'r', 5), " &
               "('Serial0/1', '10.0.1.1', '255.255.255.0', 'R3', 'Serial0/0', '10.0.1.2', '255.255.255.0', 1, 'r', 5), " &
               "('Serial0/0', '10.0.1.2', '255.255.255.0', 'R2', 'Serial0/1', '10.0.1.1', '255.255.255.0', 1, 'r', 6), " &
               "('Serial0/1', '10.0.2.1', '255.255.255.0', 'R4', 'Serial0/0', '10.0.2.2', '255.255.255.0', 1, 'r', 6), " &
               "('Serial0/2', '10.0.3.1', '255.255.255.0', 'R5', 'Serial0/0', '10.0.3.2', '255.255.255.0', 1, 'r', 6), " &
               "('Serial0/0', '10.0.2.2', '255.255.255.0', 'R3', 'Serial0/1', '10.0.2.1', '255.255.255.0', 1, 'r', 7), " &
               "('FastEthernet0/0', '10.0.9.1', '255.255.255.0', 'UA', 'UA', 'UA', 'UA', 1, 'r', 7)")
        ChooseDevice(f, "R1")
        Dim p = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        p.txtdestination.Text = "10.0.9.1"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() p.butping.PerformClick())
        Assert.Contains("Success rate is 100 percent", p.txtpingresponse.Text)
        CloseAll()
    End Sub

    <Fact>
    Public Sub TheRouterAnswersEnableShowVersionAndPing()
        Dim f = OpenGui()
        ChooseDevice(f, "R1")
        f.butconsole.PerformClick()
        Dim c = Application.OpenForms.OfType(Of frmconsole)().Single()
        Dim enter = Sub() c.GetType().GetMethod("txtconsole_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {c.txtconsole, New KeyEventArgs(Keys.Enter)})
        enter()
        c.txtconsole.AppendText("enable")
        enter()
        Assert.Equal("R1#", c.txtconsole.Lines.Last())
        c.txtconsole.AppendText("telnet SW1")
        enter()
        Assert.Contains("!!!!!", c.txtconsole.Text)
        c.Close()
        Activate(f)
        Dim d = CType(ClickTask(f, "IOS show commands"), frmiosshowcommands)
        d.cboshowcmd.SelectedItem = "show version"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butshowcmd.PerformClick())
        Assert.StartsWith("R1#" & vbNewLine & "Cisco Internetwork Operating System Software", d.txtshowcmd.Text)
        d.Close()
        Activate(f)
        Dim p = CType(ClickTask(f, "Ping and Traceroute"), frmtestconnectivity)
        p.txtdestination.Text = "SW1"
        TestSupport.Messages(MsgBoxResult.Ok, Sub() p.butping.PerformClick())
        Assert.Contains("Success rate is 100 percent", p.txtpingresponse.Text)
        CloseAll()
    End Sub

    <Fact>
    Public Sub SwitchFundamentalsShowsShowVersion()
        Dim f = OpenGui()
        Dim d = CType(ClickTask(f, "Switch Fundamentals"), frmswitchfundamentals)
        Assert.NotEqual("", d.txtfundamentals.Text)
        CloseAll()
    End Sub

    <Fact>
    Public Sub VlanDatabaseListsAndDeletesAndAddAnswersTheDemoGate()
        Dim f = OpenGui()
        Scalar("insert into vlan_info (vlan_num, vlan_name, ref_dev) select 10, 'lab', dev_no from switch_dev where dev_name='SW1'")
        Dim d = CType(ClickTask(f, "VLAN Database"), frmvlanconfiguration)
        Assert.Contains("This feature is not available in demo version", TestSupport.Messages(MsgBoxResult.Ok, Sub() d.butadd.PerformClick()))
        d.dgvlandet.CurrentCell = d.dgvlandet.Rows(0).Cells(0)
        d.dgvlandet.Rows(0).Selected = True
        d.butdelete.PerformClick()
        Assert.Equal(0, Num("select count(*) from vlan_info"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub VlanDeleteAfterARowHeaderClickRemovesThatRowFromGridAndDatabase()
        Dim f = OpenGui()
        Scalar("insert into vlan_info (vlan_num, vlan_name, ref_dev) select v, n, dev_no from switch_dev, (select 10 v, 'Sales' n union select 20, 'HR') where dev_name='SW1'")
        Dim d = CType(ClickTask(f, "VLAN Database"), frmvlanconfiguration)
        Dim r = d.dgvlandet.GetRowDisplayRectangle(1, False)
        Dim m = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(d.dgvlandet, {New MouseEventArgs(MouseButtons.Left, 1, 5, r.Y + 5, 0)})
        d.butdelete.PerformClick()
        Assert.Equal("10", CStr(d.dgvlandet.Rows.Cast(Of DataGridViewRow)().Single().Cells(0).Value))
        Assert.Equal(10, Num("select group_concat(vlan_num) from vlan_info"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub StpRootAndPvstpUplinkfastAreSentAndGraded()
        Dim f = OpenGui(True)
        Scalar("insert into LabDemoGUI_CorAnswers (ansind, devname, labind, corans) values (8, 'SW1', 1, 'vlan1#root'), (9, 'SW1', 1, 'enable#uplinkfast')")
        Dim s = CType(ClickTask(f, "STP"), frmstpconfiguration)
        s.chkrootswitch.Checked = True
        TestSupport.Messages(MsgBoxResult.Ok, Sub() s.butok.PerformClick())
        Activate(f)
        Dim v = CType(ClickTask(f, "PVSTP"), frmvstpconfiguration)
        v.chkuplinkfast.Checked = True
        TestSupport.Messages(MsgBoxResult.Ok, Sub() v.butok.PerformClick())
        Assert.Equal(2, Num("select count(*) from LabDemoGUI_CorAnswers where ansind in (8, 9) and userans=1"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub DiagramAndConsoleEachOpenAndGiveTheWindowBack()
        Dim f = OpenGui()
        Dim t As New Timer() With {.Interval = 200}
        Dim r1name As Object = Nothing
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.OfType(Of frmnetworkdgm)().ToList()
                                   t.Stop()
                                   r1name = d.dgcommunityinfo.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "192.168.1.1").Cells(1).Value
                                   d.butclose.PerformClick()
                               Next
                           End Sub
        t.Start()
        f.cmdnetwdgm.PerformClick()
        t.Dispose()
        Assert.Equal("FastEthernet0/0", r1name)
        Assert.False(gblnnetdgmclose)
        f.butconsole.PerformClick()
        Dim c = Application.OpenForms.OfType(Of frmconsole)().Single()
        Dim key = Sub(k As Keys) c.GetType().GetMethod("txtconsole_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {c.txtconsole, New KeyEventArgs(k)})
        key(Keys.Enter)
        c.txtconsole.AppendText("telnet R1")
        key(Keys.Enter)
        Assert.Contains("!!!!!", c.txtconsole.Text)
        c.txtconsole.AppendText("enable")
        key(Keys.Enter)
        ' An address with an empty octet is refused, not taken.
        For Each line In {"configure terminal", "interface vlan 1", "ip address 10..1.1 255.255.255.0"}
            c.txtconsole.AppendText(line)
            key(Keys.Enter)
        Next
        Assert.Contains("% Invalid input", c.txtconsole.Text.Substring(c.txtconsole.Text.LastIndexOf("10..1.1")))
        key(Keys.Control Or Keys.Z)
        c.txtconsole.AppendText("sh ")
        key(Keys.Shift Or Keys.OemQuestion)
        Assert.Contains("running-config", c.txtconsole.Text)
        Assert.False(f.trdevconf.Enabled)
        Assert.Contains("Please close the opened form", TestSupport.Messages(MsgBoxResult.Ok, Sub() f.cmdnetwdgm.PerformClick()))
        c.Close()
        Activate(f)
        Assert.False(gblnconsole)
        Assert.True(f.trdevconf.Enabled)
        CloseAll()
    End Sub

    <Fact>
    Public Sub ShowPortSecurityOfAnInterfaceGivesItsViolationModeAndStickyCount()
        Dim f = OpenGui()
        f.butconsole.PerformClick()
        Dim c = Application.OpenForms.OfType(Of frmconsole)().Single()
        Dim key = Sub(k As Keys) c.GetType().GetMethod("txtconsole_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {c.txtconsole, New KeyEventArgs(k)})
        key(Keys.Enter)
        For Each line In {"enable", "configure terminal", "interface fastethernet 0/1", "switchport port-security violation restrict", "end", "show port-security interface FastEthernet 0/1"}
            c.txtconsole.AppendText(line)
            key(Keys.Enter)
        Next
        Dim strshow As String = c.txtconsole.Text.Substring(c.txtconsole.Text.LastIndexOf("show port-security"))
        Assert.Contains("Violation Mode             : restrict", strshow)
        Assert.Contains("Sticky MAC Addresses       : 0", strshow)
        CloseAll()
    End Sub

    <Fact>
    Public Sub ExitSavesTheLabAndRemovesTheMarker()
        Dim f = OpenGui(True)
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.butexit.PerformClick())
        Assert.False(File.Exists(Marker()))
        Assert.Equal(1, Num("select last_attempted from Lab_DemoGUIExercises where labind=1"))
        Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "user_guiconf", "gui_hostname_cguitemp_1.con")))
    End Sub

    <Fact>
    Public Sub ExitFromAResetLabClearsOnlyItsOwnResetFlag()
        Dim f = OpenGui(True)
        Scalar("insert into Lab_DemoGUIExercises (labind, labname, labfile, labdesc, lab_reset) values (2, 'Other', '\labs\other.exp', 'Other', 1)")
        Scalar("update Lab_DemoGUIExercises set lab_reset=1")
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.butexit.PerformClick())
        Assert.Equal("0,1", Scalar("select group_concat(lab_reset) from (select lab_reset from Lab_DemoGUIExercises order by labind)"))
    End Sub

    <Fact>
    Public Sub CompletingAResetLabClearsOnlyItsOwnResetFlag()
        Dim f = OpenGui(True)
        Scalar("insert into Lab_DemoGUIExercises (labind, labname, labfile, labdesc) values (2, 'Other', '\labs\other.exp', 'Other')")
        Scalar("update Lab_DemoGUIExercises set lab_reset=1")
        Scalar("update Lab_DemoGUIAnswers set labsuccess=1")
        Activate(f)
        Assert.Equal("0,1", Scalar("select group_concat(lab_reset) from (select lab_reset from Lab_DemoGUIExercises order by labind)"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub ASavedLabConfigurationLoadsBack()
        Dim f = OpenGui(True)
        Scalar("update switchvariables set SW1='Saved' where Config_Variable='hostname'")
        Scalar("insert into port_security (port, mac_addr, ref_dev) values ('FastEthernet0/1', '0001.0002.0003', 1)")
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.Close())
        Scalar("update switchvariables set SW1='Other' where Config_Variable='hostname'")
        Scalar("delete from port_security")
        Dim sim As New clsciscoswitchgui
        Assert.Contains("Configuration file loaded successfully into the simulator", TestSupport.Messages(MsgBoxResult.Ok, Sub() sim.loadthelab(LabPath, LabName)))
        Assert.Equal("Saved", Scalar("select SW1 from switchvariables where Config_Variable='hostname'"))
        ' The port-security records come back, and nothing of the sections after them.
        Assert.Equal("FastEthernet0/1:0001.0002.0003", Scalar("select group_concat(port||':'||mac_addr) from port_security"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub SaveConfigurationThenLoadConfigurationRestoresTheTables()
        Dim f = OpenGui()
        Scalar("insert into vlan_info (vlan_num, vlan_name, ref_dev) values (10, 'lab', 1)")
        Scalar("insert into port_security (port, mac_addr, ref_dev) values ('FastEthernet0/1', '0001.0002.0003', 1)")
        Assert.Contains("Configuration saved", TestSupport.WithFile("mine", Sub() ClickNode(f, "Save Configuration")))
        Scalar("update switchvariables set SW1='Other' where Config_Variable='hostname'")
        Scalar("delete from vlan_info")
        Scalar("delete from port_security")
        Assert.Contains("Configuration file loaded successfully into the simulator", TestSupport.WithFile("mine.con", Sub() ClickNode(f, "Load Configuration")))
        Assert.Equal("SW1", Scalar("select SW1 from switchvariables where Config_Variable='hostname'"))
        Assert.Equal("lab", Scalar("select vlan_name from vlan_info where vlan_num=10"))
        Assert.Equal("FastEthernet0/1:0001.0002.0003", Scalar("select group_concat(port||':'||mac_addr) from port_security"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub OpenExportedFileLoadsItsNetwork()
        Dim f = OpenGui()
        Scalar("insert into ospf_dev (dev_no, dev_name) values (1, 'R1')")
        Scalar("insert into ospf_ip (ip, ref) values ('9.1.1.1', 1), ('10.1.1.1', 1)")
        TestSupport.WithFile(Path.Combine(TestSupport.AppDir, "labs", "gui_hostname.exp"), Sub() ClickNode(f, "Open Exported File"))
        Activate(f)
        Assert.Equal({"[SELECT]", "Switch"}, f.cbocomumember.Items.Cast(Of String)())
        Assert.True(gblnopenexp)
        Assert.Equal("10.1.1.1", Scalar("select device_id from ospf_dev where dev_no=1"))
        CloseAll()
    End Sub

    <Fact>
    Public Sub TheLabStripCountsTheAnswersOfEachDevice()
        Dim f = OpenGui(True)
        Scalar("update LabDemoGUI_CorAnswers set userans=1 where ansind=1")
        Activate(f)
        Dim counters = CType(GetType(CiscoSwitchSimForm).GetField("txtlabsteps", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Label())
        Assert.Equal("1/3", counters(0).Text)
        Dim bars = CType(GetType(CiscoSwitchSimForm).GetField("txtincsteps", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), TextBox())
        Assert.True(bars(0).Visible)
        ' A lab attempted before whose answers now all succeed shows each bar full once: 5 + 3 steps * 3.
        Scalar("update LabDemoGUI_CorAnswers set userans=1")
        Scalar("update Lab_DemoGUIAnswers set labsuccess=1")
        Scalar("update Lab_DemoGUIExercises set last_attempted=1")
        Activate(f)
        Assert.Equal(14, bars(0).Width)
        CloseAll()
    End Sub

    <Fact>
    Public Sub TheIpValidatorTakesDottedQuadsUpTo255()
        Assert.True(CheckValidate("192.168.1.254"))
        Assert.False(CheckValidate("192.168.1.256"))
        Assert.False(CheckValidate("192.168.1"))
    End Sub
End Class
