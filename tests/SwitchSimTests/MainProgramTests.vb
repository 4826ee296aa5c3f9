Imports System.IO
Imports System.Net
Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Xunit
Imports Cisco_Juniper_switchsimulator

''' <summary>
''' The jobs of the main window and the lab manuals, behind the licence gate: each test creates
''' frmciscojunosmain itself and runs its handlers as a click runs them.
''' </summary>
Public Class MainProgramTests
    Implements IDisposable

    ''' <summary>
    ''' Holds the window under test; xUnit builds a new class instance for each test, so each test
    ''' gets its own window, and Dispose closes it.
    ''' </summary>
    Private ReadOnly main As frmciscojunosmain
    ''' <summary>
    ''' The backup tests delete this folder first, so an earlier run's backup can neither satisfy
    ''' their asserts nor give the restore-without-backup test a backup to find.
    ''' </summary>
    Private ReadOnly backupdir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "user_backup", "ce-switchsim")

    Public Sub New()
        TestSupport.ResetData()
        ' Tests assert that this flag is True while a lab manual is open and False after it
        ' closes, so it must start False rather than carry over from an earlier test.
        blnisfrunning = False
        ' The load test asserts 1 and "cisco" in these two globals after Load Lab, so they are
        ' cleared here so that only that click can set them.
        gintlabind = 0
        gstrlab_type = ""
        ' Runs after the data reset and before the window is built.
        procto_accdatabase()
        main = New frmciscojunosmain
        ' Show runs inside Messages with Ok, so a box raised while the window loads is answered
        ' instead of blocking the constructor.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() main.Show())
    End Sub

    ''' <summary>Closes every window the test left open; the main window last.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes launcher markers such as cisco_switchsim.txt or juniper_switchsimgui.txt. One
        ' left behind would make every launcher in the next test refuse, as
        ' LaunchersRefuseWhileAMarkerExists shows.
        For Each strmarker In Directory.GetFiles(Path.Combine(TestSupport.AppDir, "labs"), "*_switchsim*.txt")
            File.Delete(strmarker)
        Next
        TestSupport.Messages(MsgBoxResult.Ok, Sub()
                                                  ' ToList copies the collection before any Close,
                                                  ' because closing changes Application.OpenForms
                                                  ' during the loop. Reversing closes later-opened
                                                  ' windows first.
                                                  For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                                      If f IsNot main Then f.Close()
                                                  Next
                                                  ' Cleared before main.Close so that a flag left True
                                                  ' by a test does not reach the main window's
                                                  ' closing.
                                                  blnisfrunning = False
                                                  main.Close()
                                              End Sub)
    End Sub


    ''' <summary>
    ''' True when labs\&lt;name&gt;.txt exists under the program folder. For example,
    ''' Marker("cisco_switchsim") checks labs\cisco_switchsim.txt. The launchers create these files
    ''' and closing a simulator removes them.
    ''' </summary>
    Private Shared Function Marker(ByVal name As String) As Boolean
        Return File.Exists(Path.Combine(TestSupport.AppDir, "labs", name & ".txt"))
    End Function

    ''' <summary>Raises a protected On... event method, as the user's mouse would.</summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        ' Finds a non-public instance method whose single parameter type is exactly e's runtime
        ' type. Passing EventArgs.Empty matches OnTick(EventArgs), and a
        ' TreeNodeMouseClickEventArgs matches OnNodeMouseClick. The handlers then run as they
        ' would from real input.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>Runs action, which shows a modal T; handle gets the dialog once it is up.</summary>
    Private Shared Sub WithDialog(Of T As Form)(ByVal action As Action, ByVal handle As Action(Of T))
        ' Set by the Tick handler and read after action returns. It also stops handle from running
        ' again, since the timer keeps ticking every 50 ms.
        Dim done As Boolean
        ' A Forms timer ticks through the UI message loop, which the modal dialog keeps pumping.
        ' Its Tick handler can therefore run while action is still blocked inside ShowDialog.
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Only a visible T counts, so a form of that type that exists
                                   ' but is not shown is not handed to handle.
                                   Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If dlg IsNot Nothing AndAlso Not done Then
                                       done = True
                                       handle(dlg)
                                   End If
                               End Sub
        timer.Start()
        Try
            ' Returns only once the dialog closes, so handle must close it (for example by
            ' clicking a button), or the test hangs here.
            action()
        Finally
            ' Disposed in Finally so the timer stops even when action throws.
            timer.Dispose()
        End Try
        ' Fails the test when action returned without a visible T ever being seen.
        Assert.True(done, GetType(T).Name & " was not shown")
    End Sub

    Private Function OpenConsoleManual() As frmlabs
        ' No would decline if a question appeared, but Assert.Empty fails the test if any box
        ' appears at all. A missing reader or any refusal therefore shows up here.
        Assert.Empty(TestSupport.Messages(MsgBoxResult.No, Sub() main.butlabexconsolebased.PerformClick()))
        ' Single fails unless exactly one lab manual window is open after the click.
        Return Application.OpenForms.OfType(Of frmlabs)().Single()
    End Function

    ''' <summary>
    ''' Walks the tree one level per caption: the first caption among the root nodes, each later one
    ''' among the children of the previous match. For example, Node(lf, CiscoRoot, CiscoLab) returns
    ''' the "Setting Host Name" child of the Cisco root.
    ''' </summary>
    Private Shared Function Node(ByVal lf As frmlabs, ByVal ParamArray captions() As String) As TreeNode
        Dim nodes As TreeNodeCollection = lf.trlabexercise.Nodes
        Dim found As TreeNode = Nothing
        For Each caption In captions
            ' First throws when no node at that level has the caption, so a renamed node fails the
            ' test here.
            found = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = caption)
            nodes = found.Nodes
        Next
        ' With no captions the loop never runs and the result is Nothing.
        Return found
    End Function

    Private Shared Sub Click(ByVal lf As frmlabs, ByVal n As TreeNode, ByVal button As MouseButtons)
        ' One click at point 0,0 on node n, raised the way a real mouse click would raise it.
        Raise(lf.trlabexercise, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(n, button, 1, 0, 0))
        ' Closed after every click so a menu the handler showed does not stay open. The tests use
        ' its items through PerformClick instead.
        lf.popupmenu.Close()
    End Sub

    ''' <summary>
    ''' Captions must match the tree text exactly. The Juniper lab caption is "Setting the Host
    ''' name" while the Cisco one is "Setting Host Name".
    ''' </summary>
    Private Const CiscoRoot As String = "Switch IOS(Cisco) Fundamental Exercises"
    Private Const CiscoLab As String = "Setting Host Name"
    Private Const JuniperLab As String = "Setting the Host name"

    ' Job 1: slideshow, the buttons that hold it, the feature texts, the status bar, Exit.
    <Fact>
    Public Sub MainWindowSlideshowTextsStatusBarAndExit()
        ' Two slideshow ticks from the start land on the Juniper console text checked below.
        Raise(main.Timer1, "OnTick", EventArgs.Empty)
        Raise(main.Timer1, "OnTick", EventArgs.Empty)
        Assert.Equal("Juniper Switch Simulator Console based", main.lbltemptext.Text)
        ' The first Btn3 click stops the slideshow on the Cisco GUI text, and the second click
        ' starts it again.
        main.Btn3.PerformClick()
        Assert.False(main.Timer1.Enabled)
        Assert.Equal("Cisco Switch Simulator GUI based", main.lbltemptext.Text)
        main.Btn3.PerformClick()
        Assert.True(main.Timer1.Enabled)

        ' One tick of the second timer fills in the first feature text.
        Raise(main.Timer2, "OnTick", EventArgs.Empty)
        Assert.Contains("Configure routers,switches and workstations", main.lblmainfeatures1.Text)

        Raise(main.mnuabout, "OnMouseHover", EventArgs.Empty)
        ' panel1 is read through reflection because it is a private field of the main window.
        Dim panel1 = CType(GetType(frmciscojunosmain).GetField("panel1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), StatusBarPanel)
        Assert.Equal("Displays the about window", panel1.Text)

        ' An open GUI simulator's marker makes Exit refuse with a message and leave the window
        ' shown.
        File.Create(Path.Combine(TestSupport.AppDir, "labs", "cisco_switchsimgui.txt")).Close()
        Assert.Equal({"Close any other opened simulator window before closing the main window"}, TestSupport.Messages(MsgBoxResult.Ok, Sub() main.butexit.PerformClick()))
        Assert.True(main.Visible)
        ' With the marker gone, the Exit menu item closes and disposes the window.
        File.Delete(Path.Combine(TestSupport.AppDir, "labs", "cisco_switchsimgui.txt"))
        TestSupport.Messages(MsgBoxResult.Ok, Sub() main.mnuexit.PerformClick())
        Assert.True(main.IsDisposed)
    End Sub

    ' Job 2: each launcher, from its menu item and its button, opens its simulator and makes its
    ' marker; closing the simulator's window removes the marker again.
    <Theory>
    <InlineData("mnuciscoswsim", "butopennetsimconsole", "cisco_switchsim")>
    <InlineData("mnujuniperswsim", "butopennetsimgui", "juniper_switchsim")>
    <InlineData("mnuciscoswsimgui", "butciscoswsimgui", "cisco_switchsimgui")>
    <InlineData("mnujuniperswsimgui", "butjuniperswsimgui", "juniper_switchsimgui")>
    Public Sub LauncherOpensTheSimulatorAndItsMarker(ByVal menuitem As String, ByVal button As String, ByVal markername As String)
        For Each launcher In {menuitem, button}
            ' A snapshot of the open forms, so the windows the launcher adds can be told apart
            ' afterwards.
            Dim before = Application.OpenForms.Cast(Of Form)().ToList()
            ' The control is fetched by name as a non-public instance property. The value is typed
            ' Object, so PerformClick below is bound late.
            Dim item = GetType(frmciscojunosmain).GetProperty(launcher, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main)
            Assert.Empty(TestSupport.Messages(MsgBoxResult.Ok, Sub() item.PerformClick()))
            Assert.True(Marker(markername))
            Dim simwindows = Application.OpenForms.Cast(Of Form)().Where(Function(f) Not before.Contains(f) AndAlso f.Visible).ToList()
            Assert.NotEmpty(simwindows)
            ' Launching a simulator leaves the main window enabled.
            Assert.True(main.Enabled)
            ' Yes answers any question the simulator asks on closing. Closing removes the marker,
            ' so the button pass of the loop is not refused.
            TestSupport.Messages(MsgBoxResult.Yes, Sub() simwindows.ForEach(Sub(f) f.Close()))
            Assert.False(Marker(markername))
        Next
    End Sub

    ' Rule of job 2: while any simulator's marker exists, every launcher refuses.
    <Fact>
    Public Sub LaunchersRefuseWhileAMarkerExists()
        ' One marker of any simulator is enough; the four clicks below cover both makers and both
        ' kinds.
        File.Create(Path.Combine(TestSupport.AppDir, "labs", "juniper_switchsimgui.txt")).Close()
        Dim texts = TestSupport.Messages(MsgBoxResult.Ok, Sub()
                                                              main.mnuciscoswsim.PerformClick()
                                                              main.butopennetsimgui.PerformClick()
                                                              main.mnuciscoswsimgui.PerformClick()
                                                              main.butjuniperswsimgui.PerformClick()
                                                          End Sub)
        Assert.Equal(Enumerable.Repeat("Close any other opened simulator window", 4), texts)
        ' Or rather than OrElse evaluates all three checks. The GUI Juniper marker is left out
        ' because this test made it.
        Assert.False(Marker("cisco_switchsim") Or Marker("juniper_switchsim") Or Marker("cisco_switchsimgui"))
    End Sub

    ' Job 3: backup writes both databases' lab tables and the saved lab files.
    <Fact>
    Public Sub BackupWritesBothDatabasesAndTheSavedLabs()
        If Directory.Exists(backupdir) Then Directory.Delete(backupdir, True)
        ' A saved console lab; the backup is expected to copy it into its own user_conf folder.
        File.WriteAllText(Path.Combine(TestSupport.AppDir, "user_conf", "lab_saved.con"), "hostname S1")
        Dim texts = TestSupport.Messages(MsgBoxResult.Ok, Sub() main.butbackuplabconf.PerformClick())
        Assert.Contains("Backup files stored in the location:", Assert.Single(texts))
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(backupdir, "juniper_backup.xml"))
        ' The Juniper backup reads back as a DataSet of 12 tables.
        Assert.Equal(12, ds.Tables.Count)
        Assert.True(File.Exists(Path.Combine(backupdir, "cisco_backup.xml")))
        Assert.True(File.Exists(Path.Combine(backupdir, "user_conf", "lab_saved.con")))
    End Sub

    ' Job 4 and its rule: a backup restores the lab tables and the saved lab files.
    <Fact>
    Public Sub RestoreBringsBackTheBackedUpLabs()
        ' Marks lab 1 and adds a GUI save so the restore has something visible to bring back.
        Sql("switch_simulator_db", "update Lab_DemoExercises set last_attempted=1, lab_bookmarked=1")
        File.WriteAllText(Path.Combine(TestSupport.AppDir, "user_guiconf", "gui_saved.txt"), "SW1")
        TestSupport.Messages(MsgBoxResult.Ok, Sub() main.mnubackuplabconf.PerformClick())
        ' Data is reset between backup and restore, so the values asserted next come from the
        ' backup.
        TestSupport.ResetData()
        Dim texts = TestSupport.Messages(MsgBoxResult.Ok, Sub() main.mnurestorelabconf.PerformClick())
        Assert.Contains("Lab configuration restored successfuly", texts)
        Assert.True(CBool(Sql("switch_simulator_db", "select lab_bookmarked from Lab_DemoExercises where labind=1")))
        Assert.True(CBool(Sql("switch_simulator_db", "select last_attempted from Lab_DemoExercises where labind=1")))
        Assert.True(File.Exists(Path.Combine(TestSupport.AppDir, "user_guiconf", "gui_saved.txt")))
    End Sub

    ' Job 4 without a backup, from the button and from the menu: only the code's own message.
    <Fact>
    Public Sub RestoreWithoutBackupSaysSo()
        If Directory.Exists(backupdir) Then Directory.Delete(backupdir, True)
        ' The button and the menu item each give exactly one box, with the same text.
        Assert.Equal({"Could not restore ,backup files not exists"}, TestSupport.Messages(MsgBoxResult.Ok, Sub() main.butrestorelabconf.PerformClick()))
        Assert.Equal({"Could not restore ,backup files not exists"}, TestSupport.Messages(MsgBoxResult.Ok, Sub() main.mnurestorelabconf.PerformClick()))
    End Sub

    ' Job 5, load: the reader is found, the manual decrypted, the tree built and coloured.
    <Fact>
    Public Sub ConsoleLabManualOpensColouredFromTheDatabases()
        ' The Cisco lab is completed and the Juniper lab only attempted, which yields green bold
        ' and orange below.
        Sql("switch_simulator_db", "update Lab_DemoExercises set last_attempted=1, lab_completed=1, lab_bookmarked=1")
        Sql("junos_switchsim", "update Lab_DemoExercises set last_attempted=1")
        Dim lf = OpenConsoleManual()
        Assert.True(blnisfrunning)
        Assert.Equal(6, lf.trlabexercise.Nodes.Count)
        ' Counts entries two levels down, taking each child's own child count, or 1 when it is a
        ' leaf. A child holding 5 labs counts 5, and a leaf child counts 1; the total is 64.
        Assert.Equal(64, lf.trlabexercise.Nodes.Cast(Of TreeNode)().Sum(Function(r) r.Nodes.Cast(Of TreeNode)().Sum(Function(c) If(c.Nodes.Count = 0, 1, c.Nodes.Count))))
        Dim cisco = Node(lf, CiscoRoot, CiscoLab)
        Assert.Equal(Color.LightGreen, cisco.ForeColor)
        Assert.True(cisco.NodeFont.Bold)
        Assert.Equal(Color.Orange, Node(lf, "Basic Exercises", "Lab Exercises using Juniper switches", JuniperLab).ForeColor)
        ' The manual written next to the program must start with the PDF header, showing it was
        ' decrypted before display.
        Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(app_path1(), "Switching-Manual-Demo.pdf")))
        TestSupport.Messages(MsgBoxResult.Ok, Sub() lf.Close())
        ' Closing the manual clears the running flag that the launchers check.
        Assert.False(blnisfrunning)
    End Sub

    ' Rule of job 5: with no reader entry, "No" to installing one shows no manual, so neither lab
    ' manual's launcher nor Exit is refused afterwards.
    <Fact>
    Public Sub NoReaderAndNoInstallLeavesTheMainWindowFree()
        ' Mono's file-based registry keeps each key as a directory under MONO_REGISTRY_PATH.
        ' Renaming that directory hides the reader's key from the program.
        Dim reader = Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", "software", "adobe", "acrobat reader")
        Directory.Move(reader, reader & ".off")
        Try
            Dim texts = TestSupport.Messages(MsgBoxResult.No, Sub()
                                                                  main.butlabexconsolebased.PerformClick()
                                                                  main.mnuguilabex.PerformClick()
                                                              End Sub)
            ' Each of the two manual launchers gives the same two boxes, and No shows no manual.
            Assert.Equal({"Acrobat Reader is not installed", "Do you want to install?", "Acrobat Reader is not installed", "Do you want to install?"}, texts)
        Finally
            ' Restored in Finally so later tests find the reader even when an assert above fails.
            Directory.Move(reader & ".off", reader)
        End Try
        ' With no manual shown, Exit closes the main window without any box.
        Assert.Empty(TestSupport.Messages(MsgBoxResult.Ok, Sub() main.butexit.PerformClick()))
        Assert.True(main.IsDisposed)
    End Sub

    ' Job 5, left click: frmviewandloadlab asks; View Lab moves the manual to the lab.
    <Fact>
    Public Sub LeftClickAsksThenViewsTheLab()
        Dim lf = OpenConsoleManual()
        ' The left click shows frmviewandloadlab modally, so the chooser is handled inside
        ' WithDialog.
        WithDialog(Of frmviewandloadlab)(Sub() Click(lf, Node(lf, "Basic Exercises", "Lab Exercises using Juniper switches", JuniperLab), MouseButtons.Left),
                                         Sub(dlg)
                                             Assert.Equal(JuniperLab, dlg.lbllabname.Text)
                                             dlg.butviewlab.PerformClick()
                                         End Sub)
        ' The manual's PDF control sits first in Panel2. View Lab sets its named destination to
        ' the chosen lab's section.
        Assert.Equal("junos_hostname", CType(lf.Panel2.Controls(0), AxAcroPDFLib.AxAcroPDF).NamedDest)
    End Sub

    ' Job 5, Load Lab (from the chooser): the lab goes to the Cisco console simulator.
    <Fact>
    Public Sub LoadLabHandsTheLabToTheConsoleSimulator()
        Dim lf = OpenConsoleManual()
        Dim texts As List(Of String) = Nothing
        WithDialog(Of frmviewandloadlab)(Sub() Click(lf, Node(lf, CiscoRoot, CiscoLab), MouseButtons.Left),
                                         Sub(dlg) texts = TestSupport.Messages(MsgBoxResult.Ok, Sub() dlg.butloadlab.PerformClick()))
        Assert.Contains("Lab has been successfully loaded into the simulator", texts)
        Assert.True(Marker("cisco_switchsim"))
        ' Load Lab publishes the lab's index and type through these globals for the simulator.
        Assert.Equal(1, gintlabind)
        Assert.Equal("cisco", gstrlab_type)
        Assert.Equal("ios_hostname", CType(lf.Panel2.Controls(0), AxAcroPDFLib.AxAcroPDF).NamedDest)
    End Sub

    ' Rule of job 5: leaving a reset lab clears only that lab's reset flag.
    <Fact>
    Public Sub LeavingAResetLabClearsOnlyItsOwnResetFlag()
        Dim lf = OpenConsoleManual()
        ' Loads lab 1 first so it becomes the lab the manual is on.
        WithDialog(Of frmviewandloadlab)(Sub() Click(lf, Node(lf, CiscoRoot, CiscoLab), MouseButtons.Left),
                                         Sub(dlg) TestSupport.Messages(MsgBoxResult.Ok, Sub() dlg.butloadlab.PerformClick()))
        ' A second row whose reset flag must survive.
        Sql("switch_simulator_db", "insert into Lab_DemoExercises (labind, labname, labfile, labdesc) values (2, 'Other', '\labs\other.exp', 'Other')")
        ' Both rows are marked as reset before the view.
        Sql("switch_simulator_db", "update Lab_DemoExercises set lab_reset=1")
        Click(lf, Node(lf, CiscoRoot, CiscoLab), MouseButtons.Right)
        lf.mnuviewlab.PerformClick()
        ' Ordered by labind, "0,1" means lab 1's flag was cleared and lab 2's was kept.
        Assert.Equal("0,1", Sql("switch_simulator_db", "select group_concat(lab_reset) from (select lab_reset from Lab_DemoExercises order by labind)"))
    End Sub

    ' Rule of job 5: the lab list decides; a lab it does not name is not in the demo.
    <Fact>
    Public Sub LabNotInTheDemoListIsRefused()
        Dim lf = OpenConsoleManual()
        ' A real tree node whose lab is absent from the demo's lab list.
        Click(lf, Node(lf, CiscoRoot, "Introduction to Switch"), MouseButtons.Right)
        Assert.Equal({"Demo version doesn't support this lab"}, TestSupport.Messages(MsgBoxResult.Ok, Sub() lf.mnuloadlab.PerformClick()))
        ' The refused load creates no simulator marker.
        Assert.False(Marker("cisco_switchsim"))
    End Sub

    ' Rule of job 5: a lab's bookmark and reset update its row.
    <Fact>
    Public Sub BookmarkAndResetOneLab()
        ' The row names hn.conf, and the reset is expected to delete the hn.tbl file with the same
        ' base name.
        Sql("junos_switchsim", "update Lab_DemoExercises set last_attempted=1, lab_conf_filename='hn.conf'")
        File.WriteAllText(Path.Combine(TestSupport.AppDir, "user_conf", "hn.tbl"), "")
        Dim lf = OpenConsoleManual()
        Dim n = Node(lf, "Basic Exercises", "Lab Exercises using Juniper switches", JuniperLab)
        Click(lf, n, MouseButtons.Right)
        ' A single lab's menu item reads "Bookmark lab"; a section's reads "Bookmark all labs".
        Assert.Equal("Bookmark lab", lf.mnubookmarklab.Text)
        lf.mnubookmarklab.PerformClick()
        Assert.True(CBool(Sql("junos_switchsim", "select lab_bookmarked from Lab_DemoExercises")))
        Click(lf, n, MouseButtons.Right)
        ' Clicking it again on the bookmarked lab, answered Yes, clears the bookmark.
        TestSupport.Messages(MsgBoxResult.Yes, Sub() lf.mnubookmarklab.PerformClick())
        Assert.False(CBool(Sql("junos_switchsim", "select lab_bookmarked from Lab_DemoExercises")))

        Click(lf, n, MouseButtons.Right)
        ' Reset is enabled because the lab was attempted.
        Assert.True(lf.mnuresetlabs.Enabled)
        Assert.Contains("Lab has been reset to default values", TestSupport.Messages(MsgBoxResult.Yes, Sub() lf.mnuresetlabs.PerformClick()))
        Assert.False(CBool(Sql("junos_switchsim", "select last_attempted from Lab_DemoExercises")))
        Assert.True(CBool(Sql("junos_switchsim", "select lab_reset from Lab_DemoExercises")))
        Assert.False(File.Exists(Path.Combine(TestSupport.AppDir, "user_conf", "hn.tbl")))
        ' The node is looked up again and is back to black, as for a lab never attempted.
        Assert.Equal(Color.Black, Node(lf, "Basic Exercises", "Lab Exercises using Juniper switches", JuniperLab).ForeColor)
    End Sub

    ' Rule of job 5: a section or a group is bookmarked and reset as a whole.
    <Fact>
    Public Sub BookmarkAndResetASectionAndAGroup()
        Sql("switch_simulator_db", "update Lab_DemoExercises set last_attempted=1")
        Dim lf = OpenConsoleManual()
        ' A right click on the root node acts on every lab under it.
        Click(lf, Node(lf, CiscoRoot), MouseButtons.Right)
        Assert.Equal("Bookmark all labs", lf.mnubookmarklab.Text)
        lf.mnubookmarklab.PerformClick()
        Assert.True(CBool(Sql("switch_simulator_db", "select lab_bookmarked from Lab_DemoExercises")))
        Click(lf, Node(lf, CiscoRoot), MouseButtons.Right)
        Assert.True(lf.mnuresetlabs.Enabled)
        TestSupport.Messages(MsgBoxResult.Yes, Sub() lf.mnuresetlabs.PerformClick())
        Assert.False(CBool(Sql("switch_simulator_db", "select last_attempted from Lab_DemoExercises")))

        ' A group node, not a leaf, bookmarks the labs of the Juniper database.
        Click(lf, Node(lf, "Basic Exercises", "Lab Exercises using Juniper switches"), MouseButtons.Right)
        lf.mnubookmarklab.PerformClick()
        Assert.True(CBool(Sql("junos_switchsim", "select lab_bookmarked from Lab_DemoExercises")))
    End Sub

    ' Job 5, File menu: its items follow the databases; reset all, clear all, view bookmarked, exit.
    <Fact>
    Public Sub FileMenuResetsAndClearsEveryLab()
        ' The saved file named in the row must be deleted by Reset all.
        Sql("switch_simulator_db", "update Lab_DemoExercises set last_attempted=1, lab_bookmarked=1, lab_conf_filename='hn_temp_1.con'")
        File.WriteAllText(Path.Combine(TestSupport.AppDir, "user_conf", "hn_temp_1.con"), "")
        Dim lf = OpenConsoleManual()
        ' Opening the File menu first sets its items' state. All three are enabled because a row
        ' is attempted and bookmarked.
        lf.mnufile.PerformClick()
        Assert.True(lf.mnuresetalllabs.Enabled And lf.mnuclearallbookmarks.Enabled And lf.mnuviewbookmarkedlabs.Enabled)
        lf.mnuviewbookmarkedlabs.PerformClick()
        ' Viewing bookmarked labs expands the Cisco root, which holds the bookmarked lab.
        Assert.True(Node(lf, CiscoRoot).IsExpanded)
        lf.mnuclearallbookmarks.PerformClick()
        Assert.False(CBool(Sql("switch_simulator_db", "select lab_bookmarked from Lab_DemoExercises")))
        TestSupport.Messages(MsgBoxResult.Yes, Sub() lf.mnuresetalllabs.PerformClick())
        Assert.False(CBool(Sql("switch_simulator_db", "select last_attempted from Lab_DemoExercises")))
        Assert.False(File.Exists(Path.Combine(TestSupport.AppDir, "user_conf", "hn_temp_1.con")))
        TestSupport.Messages(MsgBoxResult.Ok, Sub() lf.mnuexit.PerformClick())
        ' Exit from the manual disposes it and clears the running flag.
        Assert.True(lf.IsDisposed)
        Assert.False(blnisfrunning)
    End Sub

    ' Job 6: the GUI lab manual lists both databases' GUI labs and loads one into its simulator.
    <Fact>
    Public Sub GuiLabManualListsAndLoadsTheGuiLabs()
        ' An attempted GUI lab is expected in orange.
        Sql("switch_simulator_db", "update Lab_DemoGUIExercises set last_attempted=1")
        Assert.Empty(TestSupport.Messages(MsgBoxResult.No, Sub() main.mnuguilabex.PerformClick()))
        Dim gf = Application.OpenForms.OfType(Of frmguilabs)().Single()
        ' One root node for each database's GUI labs; the first root's first lab loads into the
        ' Cisco GUI simulator.
        Assert.Equal(2, gf.trguilabs.Nodes.Count)
        Dim lab = gf.trguilabs.Nodes(0).Nodes(0)
        Assert.Equal(Color.Orange, lab.ForeColor)
        Assert.NotEmpty(gf.trguilabs.Nodes(1).Nodes)
        gf.trguilabs.SelectedNode = lab
        TestSupport.Messages(MsgBoxResult.Ok, Sub() gf.butloadlab.PerformClick())
        Assert.True(Marker("cisco_switchsimgui"))
        ' Loading publishes the lab's caption through the lab_name global.
        Assert.Equal(lab.Text, lab_name)
        TestSupport.Messages(MsgBoxResult.Ok, Sub() gf.Close())
        Assert.False(blnisfrunning)
    End Sub

    ' Job 7: About shows the main window's name, version and copyright, modally.
    <Fact>
    Public Sub AboutShowsNameVersionAndCopyright()
        WithDialog(Of frmabout)(Sub() main.mnuabt.PerformClick(),
                                Sub(dlg)
                                    Assert.Equal("Switch Simulator", dlg.lblproduct.Text)
                                    Assert.Contains("4.1.0", dlg.lblversion.Text)
                                    Assert.StartsWith("Copyright", dlg.lblcopyright.Text)
                                    ' OK closes the dialog so the click in action can return.
                                    dlg.butok.PerformClick()
                                End Sub)
    End Sub

    ' Job 8: the update server cannot be reached, so the code's own path ends at its message.
    <Fact>
    Public Sub CheckForUpdatesEndsAtLatestVersion()
        Dim texts = TestSupport.Messages(MsgBoxResult.Ok, Sub() main.mnucheckforupdates.PerformClick())
        ' Only the last box is checked, so boxes shown earlier on the unreachable-server path do
        ' not matter.
        Assert.Equal("You have latest Switch Simulator", texts.Last())
    End Sub

    ' Job 8, frmdownload: downloads into the program folder and names the saved file.
    <Fact>
    Public Sub DownloadSavesTheFileInTheProgramFolder()
        Dim src = Path.Combine(Path.GetTempPath(), "SwitchSimUpdate.exe")
        ' A local file URL lets the download run without any network.
        File.WriteAllText(src, "update")
        Dim dw As New frmdownload
        dw.url = New Uri(src).AbsoluteUri
        TestSupport.Messages(MsgBoxResult.Ok, Sub() dw.ShowDialog())
        Assert.False(dw.DwCancel)
        Assert.Equal("update", File.ReadAllText(DownloadedFileLink))
        ' Backslashes are turned into slashes so the path resolves on Unix under Mono before it is
        ' compared.
        Assert.Equal(Path.Combine(TestSupport.AppDir, "SwitchSimUpdate.exe"), Path.GetFullPath(DownloadedFileLink.Replace("\", "/")))
    End Sub

    ' Job 8, frmdownload: Cancel stops a download that is still running.
    <Fact>
    Public Sub DownloadCancelSetsDwCancel()
        Dim listener As New HttpListener
        ' Next's upper bound is exclusive, giving a port from 20000 to 29999.
        Dim port = New Random().Next(20000, 30000)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        ' The empty callback means a request is accepted but never answered. The download
        ' therefore stays running until Cancel.
        listener.BeginGetContext(Sub(ar)
                                 End Sub, Nothing)
        Try
            Dim dw As New frmdownload
            dw.url = "http://127.0.0.1:" & port & "/setup.exe"
            ' The form is built here, and WithDialog finds it among the open forms once ShowDialog
            ' shows it.
            WithDialog(Of frmdownload)(Sub() dw.ShowDialog(), Sub(dlg) dlg.butcancel.PerformClick())
            Assert.True(dw.DwCancel)
        Finally
            ' Closed in Finally so the port is freed even when the assert fails.
            listener.Close()
        End Try
    End Sub

    ' Job 9: Help items call Help.ShowHelp, which Mono leaves undone; nothing is shown or thrown.
    <Fact>
    Public Sub HelpItemsShowNothingOnMono()
        ' The three Help items raise no box between them.
        Assert.Empty(TestSupport.Messages(MsgBoxResult.Ok, Sub()
                                                              main.mnucont.PerformClick()
                                                              main.mnudisclaimer.PerformClick()
                                                              main.mnureg.PerformClick()
                                                          End Sub))
    End Sub
End Class
