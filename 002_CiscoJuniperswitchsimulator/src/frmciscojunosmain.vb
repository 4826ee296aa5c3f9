Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports System.Data.OleDb


''' <summary>
''' Main window of the switch simulator launcher: it runs a timed slideshow of six images with
''' feature text, opens four simulator front ends and two lab-list windows, checks a remote XML feed
''' for a newer version, and backs up or restores lab progress. Marker text files in the labs folder
''' and the blnisfrunning flag act as a lock: each launcher creates its own marker, and launches or
''' closing the form are refused while a marker exists or the flag is set. Backup copies twelve lab
''' tables from each of two Jet databases into the shared ds dataset and writes each set to XML
''' under the common application-data folder. Restore reads that XML back and writes the values into
''' the databases row by row with UPDATE statements. Timer1 rotates images every 3.8 seconds, and
''' Timer2 appends feature lines every 6 seconds until it runs out.
''' </summary>
Public Class frmciscojunosmain
    ''' <summary>
    ''' Status bar built in code by CreateMyStatusBar. It is hidden at load and made visible only by
    ''' the menu-item hover handlers, with panel1 carrying the hint text.
    ''' </summary>
    Dim statusBar1 As New StatusBar()
    Dim panel1 As New StatusBarPanel()
    Dim panel2 As New StatusBarPanel()
    ''' <summary>
    ''' Next index into strmainfeatures and strmainfeatures1 for Timer2. It starts at 1 because Load
    ''' writes index 0 straight into the labels, and reaching 5 stops the timer.
    ''' </summary>
    Dim inttxtcnt As Integer
    ''' <summary>
    ''' images and imagenames are parallel lists filled in the same order by procload_images, so
    ''' entry n of imagenames captions entry n of images. Timer1_Tick and the Btn1 to Btn6 handlers
    ''' index both lists.
    ''' </summary>
    Dim images As New List(Of Image)
    Dim imagenames As New List(Of String)
    ''' <summary>
    ''' Each array has upper bound 4, so it has slots 0 to 4. strmainfeatures(2) and
    ''' strmainfeatures(3) are never assigned and stay Nothing.
    ''' </summary>
    Dim strmainfeatures(4), strmainfeatures1(4) As String
    ''' <summary>
    ''' Slideshow position: the index of the image Timer1 shows on its next tick. After a tick it is
    ''' one past the image on screen, and it wraps to 0 before use once it reaches images.Count.
    ''' </summary>
    Dim intind As Integer
    ''' <summary>
    ''' Command shared by both backup procedures. Each backup points its Connection at a freshly
    ''' opened database, then proctoadd_dataset rewrites CommandText for every table.
    ''' </summary>
    Dim cmdsel As New OleDbCommand
    ''' <summary>
    ''' Shared accumulator for backup. proctoadd_dataset adds one DataTable per call, and each
    ''' backup writes the set to XML, then removes its tables so the next backup can add tables with
    ''' the same names.
    ''' </summary>
    Dim ds As New DataSet 'for dataset 

    ''' <summary>
    ''' Builds the status bar and adds it to the form; Load calls it once before hiding the bar.
    ''' Panel 0 is owner-drawn, so its appearance comes from DrawCustomStatusBarPanel rather than
    ''' default rendering.
    ''' </summary>
    Private Sub CreateMyStatusBar()

        ' Set the first panel with with a sunken border style and
        ' autosize it to leave room for the second and third panels.
        panel1.BorderStyle = StatusBarPanelBorderStyle.Sunken
        ' Placeholder text. The hover handlers replace it before the bar is ever shown.
        panel1.Text = "Ready..."
        panel1.AutoSize = StatusBarPanelAutoSize.Spring

        ' Set the second and third panel. The second panel is 
        ' autosized according to it contents.
        panel2.BorderStyle = StatusBarPanelBorderStyle.Raised
        panel2.ToolTipText = "Started: " + System.DateTime.Now.ToShortTimeString()
        panel2.Text = System.DateTime.Today.ToLongDateString()
        panel2.AutoSize = StatusBarPanelAutoSize.Contents

        ' Add the panels to the status bar and set the ShowPanels property
        ' to True to make the panels visible at run time.
        statusBar1.ShowPanels = True
        ' Only panel1 is added to the bar, so it is the single panel that the hover handlers write
        ' to and DrawItem paints.
        statusBar1.Panels.Add(panel1)
        ' OwnerDraw makes the bar raise DrawItem for this panel and paint nothing itself, which is
        ' why the handler is attached right after.
        statusBar1.Panels(0).Style = StatusBarPanelStyle.OwnerDraw
        ' DrawCustomStatusBarPanel reads this font, so the hint text is drawn at 10 points.
        statusBar1.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        AddHandler statusBar1.DrawItem, AddressOf DrawCustomStatusBarPanel

        ' Add the status bar to the form.
        Me.Controls.Add(statusBar1)

    End Sub

    ''' <summary>
    ''' Paints the owner-drawn panel. It fills the panel bounds with pink, then draws the panel text
    ''' left-aligned and vertically centred in the same rectangle, using statusBar1.Font.
    ''' </summary>
    Private Sub DrawCustomStatusBarPanel(ByVal sender As Object, ByVal e As StatusBarDrawItemEventArgs)
        ' Draw the background of the panel.
        e.Graphics.FillRectangle(Brushes.Pink, e.Bounds)

        ' Draw a string in the panel.
        Dim format As New StringFormat()
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Near
        e.Graphics.DrawString(e.Panel.Text, statusBar1.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), format)

    End Sub

    ''' <summary>
    ''' Guards a user close: it is allowed only when blnisfrunning is False and none of the four
    ''' marker files in the labs folder exists. Any other close reason, such as a system shutdown,
    ''' matches no Case, so Cancel is left untouched.
    ''' </summary>
    Private Sub frmciscojunosmain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blnciscofileexists, blnjunoperfileexists, blnciscogui, blnjuniper As Boolean
        ' The four markers are read before the Select, so every close, whatever its reason, checks
        ' the file system.
        blnciscofileexists = check_ciscoswitchsimfileexists()
        blnjunoperfileexists = check_juniperswitchsimfileexists()
        blnciscogui = check_ciscoswitchsimguifileexists()
        blnjuniper = check_juniperswitchsimguifileexists()
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' The operands are combined with the non-short-circuit And; all values are already
                ' computed, so every one must be False to allow the close.
                If blnisfrunning = False And blnciscofileexists = False And blnjunoperfileexists = False And blnciscogui = False And blnjuniper = False Then
                    e.Cancel = False
                    ' Application.Exit closes every open form of the application, not just this
                    ' one.
                    Application.Exit()
                Else
                    MsgBox("Close any other opened simulator window before closing the main window")
                    ' Cancelling keeps this window open; the message names the other simulator
                    ' windows as the reason.
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Startup order: stale markers are deleted first, so a marker left by an earlier session does
    ''' not block every launch. Then the status bar, the first slide, the image lists and the
    ''' feature text are prepared, and Timer2 starts the text animation.
    ''' </summary>
    Private Sub frmciscojunosmain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        checkfor_swsimfileexists()
        CreateMyStatusBar()
        ' Shows the first image at once, since Timer1's first tick comes only 3.8 seconds after
        ' procload_images starts it.
        add_imgeto_picbox("ciscoswsim_consolebased.jpg")
        ' The bar stays hidden until a menu item with a hint is hovered.
        statusBar1.Visible = False
        procload_images()
        procload_text()

        ' Index 0 of each feature array is written directly here, and Timer2 continues from index
        ' 1.
        lblmainfeatures1.Text = "---> Lab exercises - currently 100+ labs are included for both Console and GUI based."
        lblrecentupdates1.Text = "---> Saving and reloading half compleated labs."
        inttxtcnt = 1
        ' Six seconds between appended feature lines.
        Timer2.Interval = 6000
        Timer2.Start()

    End Sub

    ''' <summary>
    ''' Deletes any of the four launcher marker files that exist. Launches and closing are refused
    ''' while a marker exists, so this reset at Load clears markers left from an earlier session.
    ''' </summary>
    Private Sub checkfor_swsimfileexists()
        Dim strpath As String
        ' Markers live in the labs subfolder of App_path. The check_ and create_ functions build
        ' the same four paths, so a name changed in one place must change in all three.
        strpath = (App_path() & "\labs\cisco_switchsim.txt")
        If File.Exists(strpath) = True Then
            File.Delete(strpath)
        End If

        strpath = (App_path() & "\labs\juniper_switchsim.txt")
        If File.Exists(strpath) = True Then
            File.Delete(strpath)
        End If


        strpath = (App_path() & "\labs\cisco_switchsimgui.txt")
        If File.Exists(strpath) = True Then
            File.Delete(strpath)
        End If

        strpath = (App_path() & "\labs\juniper_switchsimgui.txt")
        If File.Exists(strpath) = True Then
            File.Delete(strpath)
        End If

    End Sub

    ''' <summary>
    ''' True when the console cisco marker exists. The other three check_ functions do the same for
    ''' their own marker names.
    ''' </summary>
    Private Function check_ciscoswitchsimfileexists() As Boolean
        Dim strpath As String
        strpath = (App_path() & "\labs\cisco_switchsim.txt")
        If File.Exists(strpath) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function check_juniperswitchsimfileexists() As Boolean
        Dim strpath As String
        strpath = (App_path() & "\labs\juniper_switchsim.txt")
        If File.Exists(strpath) = True Then
            Return True
        Else
            Return False
        End If

    End Function
    Private Function check_juniperswitchsimguifileexists() As Boolean
        Dim strpath As String
        strpath = (App_path() & "\labs\juniper_switchsimgui.txt")
        If File.Exists(strpath) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function check_ciscoswitchsimguifileexists() As Boolean
        Dim strpath As String
        strpath = (App_path() & "\labs\cisco_switchsimgui.txt")
        If File.Exists(strpath) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads the six slideshow images from the program folder, adds their captions in the same
    ''' order, then starts Timer1. Image.FromFile keeps each file open while its image is alive, and
    ''' a missing file throws here.
    ''' </summary>
    Private Sub procload_images()
        Dim stcitypath As String
        stcitypath = App_path()
        ' The position of each image in this list is the index that Btn1 to Btn6 and
        ' checkfor_buttoncolor use: Btn1 shows index 0 and Btn6 shows index 5.
        images.Add(Image.FromFile(stcitypath & "/ciscoswsim_consolebased.jpg"))
        images.Add(Image.FromFile(stcitypath & "/juniperswsim_consolebased.jpg"))
        images.Add(Image.FromFile(stcitypath & "/ciscoswsim_guibased.jpg"))
        images.Add(Image.FromFile(stcitypath & "/juniperswsim_guibased.jpg"))
        images.Add(Image.FromFile(stcitypath & "/labmanual_consolebased.jpg"))
        images.Add(Image.FromFile(stcitypath & "/labmanual_guibased.jpg"))
        imagenames.Add("Cisco Switch Simulator Console based")
        imagenames.Add("Juniper Switch Simulator Console based")
        imagenames.Add("Cisco Switch Simulator GUI based")
        imagenames.Add("Juniper Switch Simulator GUI based")
        imagenames.Add("Lab Exercises(Console based)")
        imagenames.Add("Lab Exercises(GUI based)")
        ' 3800 ms per slide; each Timer1 tick advances one image.
        Timer1.Interval = 3800
        Timer1.Start()

    End Sub

    ''' <summary>
    ''' Fills the feature strings that Timer2 appends. In VB string equality a slot left as Nothing
    ''' equals "", so Timer2 skips the unassigned slots 2 and 3 just as it skips the explicit empty
    ''' slot 4.
    ''' </summary>
    Private Sub procload_text()
        strmainfeatures(0) = "Lab exercises - currently 100+ labs are included for both Console and GUI based."
        strmainfeatures(1) = "Configure routers,switches and workstations"
        strmainfeatures(4) = ""

        strmainfeatures1(0) = "Saving and reloading half compleated labs."
        strmainfeatures1(1) = "Reseting individual and all labs to default."
        strmainfeatures1(2) = "Marking not attempted , not compleated and compleated labs in different color for easy identification."
        strmainfeatures1(3) = "Bookmarking individual labs."
        strmainfeatures1(4) = "Bookmaring all labs under selected section."

    End Sub

    ''' <summary>
    ''' Shows one image file from the program folder in PictureBox2. The file is read through a
    ''' stream that the Using block closes once the image is built.
    ''' </summary>
    Private Sub add_imgeto_picbox(strimgpath As String)
        Dim stcitypath As String

        stcitypath = App_path() & "\" & strimgpath

        Dim img As Image
        Using fs As System.IO.Stream = System.IO.File.OpenRead(stcitypath)
            img = Image.FromStream(fs)
        End Using
        PictureBox2.Image = img
    End Sub


    ''' <summary>
    ''' Hovering a top-level menu hides the hint bar. The item-level hover handlers below show it
    ''' again with their own text.
    ''' </summary>
    Private Sub mnusim_MouseHover(sender As Object, e As System.EventArgs) Handles mnusim.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnuhelp_MouseHover(sender As System.Object, e As System.EventArgs) Handles mnuhelp.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnumanual_MouseHover(sender As Object, e As System.EventArgs) Handles mnumanual.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnuciscoswsim_Click(sender As System.Object, e As System.EventArgs) Handles mnuciscoswsim.Click
        proctocall_ciscoswsim_consolebased()

    End Sub

    Private Sub mnujuniperswsim_Click(sender As System.Object, e As System.EventArgs) Handles mnujuniperswsim.Click
        proctocall_juniperswsim_consolebased()
    End Sub

    Private Sub mnuexit_Click(sender As System.Object, e As System.EventArgs) Handles mnuexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the table of contents of SwitchHelp.chm in the program folder. The disclaimer and
    ''' register handlers open named topic pages in the same file.
    ''' </summary>
    Private Sub mnucont_Click(sender As System.Object, e As System.EventArgs) Handles mnucont.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnulabex_Click(sender As System.Object, e As System.EventArgs) Handles mnulabex.Click

        proctocall_console_labmanual()

    End Sub

    Private Sub mnudisc_Click(sender As System.Object, e As System.EventArgs) Handles mnudisc.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.Topic, "disclaimer.html")
    End Sub

    Private Sub mnureg_Click(sender As System.Object, e As System.EventArgs) Handles mnureg.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.Topic, "register.html")
    End Sub

    Private Sub mnuabout_Click(sender As System.Object, e As System.EventArgs) Handles mnuabout.Click
        ' Shown modally, so this window waits until the about box closes.
        Dim f As New frmabout
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Item hover pattern: make the bar visible and put the hint into panel1, which the owner-draw
    ''' handler then paints.
    ''' </summary>
    Private Sub mnuabout_MouseHover(sender As Object, e As System.EventArgs) Handles mnuabout.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Displays the about window"
    End Sub

    Private Sub mnureg_MouseHover(sender As Object, e As System.EventArgs) Handles mnureg.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Register"
    End Sub

    Private Sub mnudisc_MouseHover(sender As Object, e As System.EventArgs) Handles mnudisc.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Disclaimer"
    End Sub

    Private Sub mnucont_MouseHover(sender As Object, e As System.EventArgs) Handles mnucont.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Contents"
    End Sub

    Private Sub mnuexit_MouseHover(sender As Object, e As System.EventArgs) Handles mnuexit.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Exits the application"
    End Sub

    Private Sub mnulabex_MouseHover(sender As Object, e As System.EventArgs) Handles mnulabex.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens Lab Manual. You will find several pre-defined labs for hands-on practice."
    End Sub

    Private Sub mnuciscoswsim_MouseHover(sender As Object, e As System.EventArgs) Handles mnuciscoswsim.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens Cisco Switch Simulator window, where in you can practice commands using a single switch interface. Useful for beginners."
    End Sub

    Private Sub mnujuniperswsim_MouseHover(sender As Object, e As System.EventArgs) Handles mnujuniperswsim.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens Juniper Switch Simulator window, where in you can practice commands using a single switch interface. Useful for beginners."
    End Sub

    ''' <summary>
    ''' Opens the lab-list window named by strfname, once a reader program is found in the registry:
    ''' "labex" opens frmlabs and "labexgui" opens frmguilabs. It first walks a product key under
    ''' the vendor key in HKLM\Software and counts the reader as installed if any version subkey has
    ''' an InstallPath subkey. Failing that, it asks checkforadobereader about a second product key.
    ''' If both are missing, it offers to open a download page. blnisfrunning is set whenever the
    ''' window branch is taken.
    ''' </summary>
    Private Sub checkforadobereader_toopenthemanual(strfname As String)
        Dim strinstpath As String
        Dim regKeyAdobeLocalMachine As RegistryKey
        Dim regKeyAppRoot As RegistryKey, regKeyAppPath As RegistryKey
        Dim intminnum As Integer = 0
        Dim strval As String = ""
        Dim blnacrobatinstalled As Boolean = False

        ' OpenSubKey returns Nothing for a missing key; only the vendor-level result is tested
        ' before going deeper.
        regKeyAdobeLocalMachine = Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")
        If Not regKeyAdobeLocalMachine Is Nothing Then
            regKeyAppRoot = regKeyAdobeLocalMachine.OpenSubKey("Acrobat Reader")
            If Not regKeyAppRoot Is Nothing Then
                Dim accountPaths() As String
                Dim strpth As String
                accountPaths = regKeyAppRoot.GetSubKeyNames()
                ' Every version subkey is scanned, and one with an InstallPath subkey is enough to
                ' set the flag. Each opened InstallPath key is closed in the loop.
                For Each strpth In accountPaths
                    strval = strpth
                    regKeyAppPath = regKeyAppRoot.OpenSubKey(strpth & "\" & "InstallPath", False)
                    If Not regKeyAppPath Is Nothing Then
                        strinstpath = regKeyAppPath.GetValue("")
                        blnacrobatinstalled = True
                        regKeyAppPath.Close()
                    End If
                Next

                regKeyAppRoot.Close()
                regKeyAdobeLocalMachine.Close()
            Else
                blnacrobatinstalled = False
            End If

        Else
            blnacrobatinstalled = False
        End If

        ' Window branch: a strfname other than the two known values opens no window but still sets
        ' blnisfrunning.
        If blnacrobatinstalled = True Then
            If strfname = "labex" Then
                Dim objf As New frmlabs
                objf.Show()
            ElseIf strfname = "labexgui" Then
                Dim objf As New frmguilabs
                objf.Show()
            End If
            ' Set right after Show, which returns immediately. From here on the launchers and
            ' FormClosing refuse to proceed while the flag stays True.
            blnisfrunning = True

        Else
            Dim bln As Boolean
            ' Second chance: the other product key name is checked before the user is told nothing
            ' is installed.
            bln = checkforadobereader()
            If bln = False Then
                MsgBox("Acrobat Reader is not installed")
                If MsgBox("Do you want to install?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Shell hands the page address to explorer.exe, which opens it in the default
                    ' browser. The returned process id goes into intminnum.
                    intminnum = Shell("explorer.exe http://get.adobe.com/reader/", AppWinStyle.NormalFocus)
                Else

                End If
            Else
                If strfname = "labex" Then
                    Dim objf As New frmlabs
                    objf.Show()
                ElseIf strfname = "labexgui" Then
                    Dim objf As New frmguilabs
                    objf.Show()
                End If
                blnisfrunning = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same registry walk as the first half of checkforadobereader_toopenthemanual, under the
    ''' second product key name. Returns True if any version subkey there has an InstallPath subkey,
    ''' and False when the vendor key, the product key or every InstallPath is missing.
    ''' </summary>
    Private Function checkforadobereader() As Boolean
        Dim strinstpath As String
        Dim regKeyAdobeLocalMachine As RegistryKey
        Dim regKeyAppRoot As RegistryKey, regKeyAppPath As RegistryKey
        Dim intminnum As Integer = 0
        Dim strval As String = ""
        Dim blnacrobatinstalled As Boolean = False
        checkforadobereader = False
        regKeyAdobeLocalMachine = Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")
        If Not regKeyAdobeLocalMachine Is Nothing Then
            regKeyAppRoot = regKeyAdobeLocalMachine.OpenSubKey("Adobe Acrobat")
            If Not regKeyAppRoot Is Nothing Then
                Dim accountPaths() As String
                Dim strpth As String
                accountPaths = regKeyAppRoot.GetSubKeyNames()
                For Each strpth In accountPaths
                    strval = strpth
                    regKeyAppPath = regKeyAppRoot.OpenSubKey(strpth & "\" & "InstallPath", False)
                    If Not regKeyAppPath Is Nothing Then
                        strinstpath = regKeyAppPath.GetValue("")
                        blnacrobatinstalled = True
                        regKeyAppPath.Close()
                    End If
                Next

                regKeyAppRoot.Close()
                regKeyAdobeLocalMachine.Close()
            Else
                blnacrobatinstalled = False
            End If

        Else
            blnacrobatinstalled = False
        End If
        If blnacrobatinstalled = True Then
            checkforadobereader = True
        Else
            checkforadobereader = False
        End If
    End Function

    ''' <summary>
    ''' Clicking or moving the mouse over the form's own surface hides the hint bar, so the hint
    ''' does not outlast the menu hover.
    ''' </summary>
    Private Sub frmciscojunosmain_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        statusBar1.Visible = False
    End Sub

    Private Sub frmciscojunosmain_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        statusBar1.Visible = False
    End Sub

    Private Sub mnuguilabex_Click(sender As System.Object, e As System.EventArgs) Handles mnuguilabex.Click

        proctocall_gui_labmanual()

    End Sub

    Private Sub mnuciscoswsimgui_Click(sender As System.Object, e As System.EventArgs) Handles mnuciscoswsimgui.Click
        proctocall_ciscoswsim_guibased()
    End Sub

    Private Sub mnujuniperswsimgui_Click(sender As System.Object, e As System.EventArgs) Handles mnujuniperswsimgui.Click
        proctocall_juniperswsim_guibased()
    End Sub

    Private Sub mnujuniperswsimgui_MouseHover(sender As Object, e As System.EventArgs) Handles mnujuniperswsimgui.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens a Juniper Switch Simulator with GUI, which may consist of a network of switches. Several labs are also available."
    End Sub

    Private Sub mnuciscoswsimgui_MouseHover(sender As Object, e As System.EventArgs) Handles mnuciscoswsimgui.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens a Cisco Switch Simulator with GUI, which may consist of a network of switches. Several labs are also available."
    End Sub

    ''' <summary>
    ''' Launches the console-based juniper simulator; it makes the same call as
    ''' mnujuniperswsim_Click.
    ''' </summary>
    Private Sub butopennetsimgui_Click(sender As System.Object, e As System.EventArgs) Handles butopennetsimgui.Click
        proctocall_juniperswsim_consolebased()
    End Sub

    Private Sub butciscoswsimgui_Click(sender As System.Object, e As System.EventArgs) Handles butciscoswsimgui.Click
        proctocall_ciscoswsim_guibased()
    End Sub

    Private Sub butjuniperswsimgui_Click(sender As System.Object, e As System.EventArgs) Handles butjuniperswsimgui.Click
        proctocall_juniperswsim_guibased()
    End Sub

    Private Sub butlabexconsolebased_Click(sender As System.Object, e As System.EventArgs) Handles butlabexconsolebased.Click
        proctocall_console_labmanual()
    End Sub

    Private Sub butlabexguibased_Click(sender As System.Object, e As System.EventArgs) Handles butlabexguibased.Click
        proctocall_gui_labmanual()
    End Sub

    ''' <summary>
    ''' Each tick shows images(intind) with its caption, highlights the matching button and advances
    ''' the index. Example: on the first tick intind is 0, so image 0 shows, Btn1 turns green and
    ''' intind becomes 1. After the sixth tick intind is 6, so the seventh tick resets it to 0 and
    ''' the cycle repeats.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        If images.Count > 0 Then
            ' The wrap happens before indexing, so intind can sit at images.Count between ticks
            ' without causing an out-of-range read.
            If intind >= images.Count Then
                intind = 0
            End If
            PictureBox2.Image = images(intind)
            lbltemptext.Text = imagenames(intind)
            ' Called before the increment, so the green button matches the image just shown.
            checkfor_buttoncolor()

            intind += 1
        End If

    End Sub

    ''' <summary>
    ''' Turns green the one button whose number is intind + 1 and turns the other five white. A
    ''' value outside 0 to 5, such as 6 right after the last image, matches no branch and leaves the
    ''' colours as they are.
    ''' </summary>
    Private Sub checkfor_buttoncolor()
        If intind = 0 Then
            Btn1.BackColor = Color.Green
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White

        ElseIf intind = 1 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.Green
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White

        ElseIf intind = 2 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.Green
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White

        ElseIf intind = 3 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.Green
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White

        ElseIf intind = 4 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.Green
            Btn6.BackColor = Color.White

        ElseIf intind = 5 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.Green

        End If
    End Sub

    ''' <summary>
    ''' Appends one line per tick to each label, for indexes 1 to 4, then disables itself on the
    ''' tick where inttxtcnt reaches 5. Trace: index 1 adds a line to both labels. Indexes 2 and 3
    ''' add only to lblrecentupdates1, because strmainfeatures(2) and (3) are Nothing. Index 4
    ''' likewise adds only there, since strmainfeatures(4) is "". The fifth tick stops the timer.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick

        ' Checked before any indexing, so the arrays' upper bound of 4 is never exceeded.
        If inttxtcnt >= 5 Then
            Timer2.Enabled = False
            Exit Sub
        End If
        ' An empty slot keeps the label unchanged instead of adding a bare arrow line.
        If strmainfeatures(inttxtcnt) = "" Then
            lblmainfeatures1.Text = lblmainfeatures1.Text
        Else
            lblmainfeatures1.Text = lblmainfeatures1.Text & vbCrLf & "---> " & strmainfeatures(inttxtcnt)
        End If


        ' The recent-updates label has no empty-slot test; slots 1 to 4 of strmainfeatures1 are
        ' all filled.
        lblrecentupdates1.Text = lblrecentupdates1.Text & vbCrLf & "---> " & strmainfeatures1(inttxtcnt)
        inttxtcnt += 1

    End Sub

    ''' <summary>
    ''' Toggles the slideshow. While Timer1 runs, a click freezes it on image 0 and highlights Btn1;
    ''' the next click restarts it. intind is not changed, so the show resumes where it stopped, and
    ''' checkfor_buttoncolor then highlights the button of the image due on the next tick, not the
    ''' one on screen.
    ''' </summary>
    Private Sub Btn1_Click(sender As System.Object, e As System.EventArgs) Handles Btn1.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(0)
            lbltemptext.Text = imagenames(0)
            Btn1.BackColor = Color.Green
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn1.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as Btn1_Click, for image 1 and Btn2. Btn3 to Btn6 follow the pattern for images
    ''' 2 to 5.
    ''' </summary>
    Private Sub Btn2_Click(sender As System.Object, e As System.EventArgs) Handles Btn2.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(1)
            lbltemptext.Text = imagenames(1)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.Green
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn2.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    Private Sub Btn3_Click(sender As System.Object, e As System.EventArgs) Handles Btn3.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(2)
            lbltemptext.Text = imagenames(2)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.Green
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn3.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    Private Sub Btn4_Click(sender As System.Object, e As System.EventArgs) Handles Btn4.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(3)
            lbltemptext.Text = imagenames(3)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.Green
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn4.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    Private Sub Btn5_Click(sender As System.Object, e As System.EventArgs) Handles Btn5.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(4)
            lbltemptext.Text = imagenames(4)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.Green
            Btn6.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn5.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    Private Sub Btn6_Click(sender As System.Object, e As System.EventArgs) Handles Btn6.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(5)
            lbltemptext.Text = imagenames(5)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
            Btn5.BackColor = Color.White
            Btn6.BackColor = Color.Green
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn6.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    ''' <summary>
    ''' Launches the console-based cisco simulator when nothing else is open. It refuses if
    ''' blnisfrunning is set or any of the four markers exists. Otherwise it creates its own marker,
    ''' gives App_path to the simulator object as getdatabase_path and calls callingmainform. The
    ''' three sibling launchers follow the same steps with their own marker and simulator class.
    ''' </summary>
    Private Sub proctocall_ciscoswsim_consolebased()
        Dim blncisco, blnjunoper, blnciscogui, blnjuniper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()
        blnciscogui = check_ciscoswitchsimguifileexists()
        blnjuniper = check_juniperswitchsimguifileexists()
        If blnisfrunning = False And blncisco = False And blnjunoper = False And blnciscogui = False And blnjuniper = False Then
            ' Wait cursor while the simulator object is created and callingmainform runs; it is
            ' reset afterwards on this same path.
            Cursor = Cursors.WaitCursor

            ' The marker is created before the simulator starts, so while it exists a second
            ' launch attempt or closing this form is refused.
            create_ciscoswsimfile()

            Dim swsim As New dllCiscoSwitchsim.clsciscoswitchsim
            ' The simulator receives the program folder as its database location, so it reads the
            ' same .mdb files that backup and restore use here.
            swsim.getdatabase_path = App_path()
            swsim.callingmainform()
            Cursor = Cursors.Default

        Else
            MsgBox("Close any other opened simulator window")
        End If

    End Sub
    ''' <summary>
    ''' Creates the empty console cisco marker and closes the handle at once; only the file's
    ''' existence matters to the check_ functions.
    ''' </summary>
    Private Sub create_ciscoswsimfile()
        Dim fstream As System.IO.FileStream
        Dim strpath As String
        fstream = Nothing
        strpath = (App_path() & "\labs\cisco_switchsim.txt")
        If File.Exists(strpath) = False Then
            fstream = System.IO.File.Create(strpath)
        End If
        fstream.Close()
    End Sub

    ''' <summary>
    ''' Same as create_ciscoswsimfile, for the console juniper marker.
    ''' </summary>
    Private Sub create_juniperswsimfile()
        Dim fstream As System.IO.FileStream
        Dim strpath As String
        fstream = Nothing
        strpath = (App_path() & "\labs\juniper_switchsim.txt")
        If File.Exists(strpath) = False Then
            fstream = System.IO.File.Create(strpath)
        End If
        fstream.Close()
    End Sub
    ''' <summary>
    ''' Same as create_ciscoswsimfile, for the GUI cisco marker.
    ''' </summary>
    Private Sub create_ciscoswsim_guifile()
        Dim fstream As System.IO.FileStream
        Dim strpath As String
        fstream = Nothing
        strpath = (App_path() & "\labs\cisco_switchsimgui.txt")
        If File.Exists(strpath) = False Then
            fstream = System.IO.File.Create(strpath)
        End If
        fstream.Close()
    End Sub

    ''' <summary>
    ''' Same as create_ciscoswsimfile, for the GUI juniper marker.
    ''' </summary>
    Private Sub create_juniperswsim_guifile()
        Dim fstream As System.IO.FileStream
        Dim strpath As String
        fstream = Nothing
        strpath = (App_path() & "\labs\juniper_switchsimgui.txt")
        If File.Exists(strpath) = False Then
            fstream = System.IO.File.Create(strpath)
        End If
        fstream.Close()
    End Sub


    ''' <summary>
    ''' Same lock check as proctocall_ciscoswsim_consolebased, then creates the console juniper
    ''' marker and starts that simulator.
    ''' </summary>
    Private Sub proctocall_juniperswsim_consolebased()
        Dim blncisco, blnjunoper, blnciscogui, blnjuniper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()
        blnciscogui = check_ciscoswitchsimguifileexists()
        blnjuniper = check_juniperswitchsimguifileexists()
        If blnisfrunning = False And blncisco = False And blnjunoper = False And blnciscogui = False And blnjuniper = False Then
            Cursor = Cursors.WaitCursor
            create_juniperswsimfile()
            Dim swsim As New dllJuniperSwitchsim.clsjuniperswitchsim
            swsim.getdatabase_path = App_path()
            swsim.callingmainform()
            Cursor = Cursors.Default

        Else
            MsgBox("Close any other opened simulator window")
        End If
    End Sub

    ''' <summary>
    ''' Same lock check, then creates the GUI cisco marker and starts the GUI cisco simulator.
    ''' </summary>
    Private Sub proctocall_ciscoswsim_guibased()
        Dim blncisco, blnjunoper, blnciscogui, blnjuniper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()
        blnciscogui = check_ciscoswitchsimguifileexists()
        blnjuniper = check_juniperswitchsimguifileexists()
        If blnisfrunning = False And blncisco = False And blnjunoper = False And blnciscogui = False And blnjuniper = False Then
            Cursor = Cursors.WaitCursor
            create_ciscoswsim_guifile()
            Dim swsim As New CiscoSwitchGUI.clsciscoswitchgui
            swsim.getdatabase_path = App_path()
            swsim.callingmainform()
            Cursor = Cursors.Default

        Else
            MsgBox("Close any other opened simulator window")
        End If
    End Sub
    ''' <summary>
    ''' Same lock check, then creates the GUI juniper marker and starts the GUI juniper simulator.
    ''' </summary>
    Private Sub proctocall_juniperswsim_guibased()
        Dim blncisco, blnjunoper, blnciscogui, blnjuniper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()
        blnciscogui = check_ciscoswitchsimguifileexists()
        blnjuniper = check_juniperswitchsimguifileexists()
        If blnisfrunning = False And blncisco = False And blnjunoper = False And blnciscogui = False And blnjuniper = False Then
            Cursor = Cursors.WaitCursor
            create_juniperswsim_guifile()
            Dim swsim As New JuniperSwitchSimGUI.clsjuniperswitchgui
            swsim.getdatabase_path = App_path()
            swsim.callingmainform()
            Cursor = Cursors.Default

        Else
            MsgBox("Close any other opened simulator window")
        End If
    End Sub

    ''' <summary>
    ''' Opens the console lab-list window. Unlike the simulator launchers, it tests only
    ''' blnisfrunning and the two console markers, so a GUI marker does not block it.
    ''' </summary>
    Private Sub proctocall_console_labmanual()
        Dim blncisco, blnjunoper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()

        If blnisfrunning = False And blncisco = False And blnjunoper = False Then
            checkforadobereader_toopenthemanual("labex")

        Else
            MsgBox("Close any other opened simulator window")
        End If

    End Sub

    ''' <summary>
    ''' Opens the GUI lab-list window with the same reduced check: blnisfrunning and the two console
    ''' markers.
    ''' </summary>
    Private Sub proctocall_gui_labmanual()
        Dim blncisco, blnjunoper As Boolean
        blncisco = check_ciscoswitchsimfileexists()
        blnjunoper = check_juniperswitchsimfileexists()

        If blnisfrunning = False And blncisco = False And blnjunoper = False Then
            checkforadobereader_toopenthemanual("labexgui")

        Else
            MsgBox("Close any other opened simulator window")
        End If

    End Sub

    Private Sub butexit_Click(sender As System.Object, e As System.EventArgs) Handles butexit.Click
        Me.Close()
    End Sub

    Private Sub butopennetsimconsole_Click(sender As System.Object, e As System.EventArgs) Handles butopennetsimconsole.Click
        proctocall_ciscoswsim_consolebased()
    End Sub

    ''' <summary>
    ''' Shows the help popup menu at x = buthelp.Left + 150 and y = 10, measured in the button's own
    ''' coordinates.
    ''' </summary>
    Private Sub buthelp_Click(sender As System.Object, e As System.EventArgs) Handles buthelp.Click
        Dim p_location As New Point(buthelp.Left + 150, 10)
        popupmenu.Show(buthelp, p_location)
    End Sub

    Private Sub mnucontents_Click(sender As System.Object, e As System.EventArgs) Handles mnucontents.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnudisclaimer_Click(sender As System.Object, e As System.EventArgs) Handles mnudisclaimer.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.Topic, "disclaimer.html")
    End Sub

    Private Sub mnuregister_Click(sender As System.Object, e As System.EventArgs) Handles mnuregister.Click
        Dim strfilepath As String = My.Application.Info.DirectoryPath & "\SwitchHelp.chm"
        Help.ShowHelp(ParentForm, strfilepath, HelpNavigator.Topic, "register.html")
    End Sub

    Private Sub mnuabt_Click(sender As System.Object, e As System.EventArgs) Handles mnuabt.Click
        Dim f As New frmabout
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Update check. When CheckExamEngineUpdates finds a newer version, this offers the download
    ''' and shows frmdownload modally with the link read from the feed. On cancel it shows this
    ''' window again; otherwise it starts the downloaded file and ends the process.
    ''' mnuchecforupdates1_Click runs the same steps.
    ''' </summary>
    Private Sub mnucheckforupdates_Click(sender As System.Object, e As System.EventArgs) Handles mnucheckforupdates.Click

        Dim blnexamenginelatestversion As Boolean = False

        blnexamenginelatestversion = CheckExamEngineUpdates()

        If blnexamenginelatestversion = True Then
            Dim ret As MsgBoxResult = MsgBox("New version of Switch Simulator is available.Do you want to update now?", MsgBoxStyle.YesNo, "Updates Available")
            If ret = MsgBoxResult.Yes Then
                ' DwLink was set by CheckExamEngineUpdates while it read the feed; frmdownload
                ' here is the form's default instance.
                frmdownload.url = Trim(DwLink)
                frmdownload.ShowDialog()

                ' Hidden only after the dialog returns, because ShowDialog blocks until the
                ' download window closes.
                Me.Hide()

                If frmdownload.DwCancel = True Then
                    MsgBox("Download cancelled by user", MsgBoxStyle.Information, "Download Updates Cancelled")
                    Me.Show()
                Else
                    MsgBox("Closing the Switch Simulator for updation " + DownloadedFileLink, MsgBoxStyle.Information, "Closing Application")
                    ' Starts the downloaded file through the shell. The End statement that follows
                    ' terminates this process immediately, without the FormClosing checks.
                    Process.Start(Trim(DownloadedFileLink))
                    End
                End If

            End If
        Else
            MsgBox("You have latest Switch Simulator", MsgBoxStyle.Information, "Check For Updates")
        End If
    End Sub

    ''' <summary>
    ''' Starts the program or document at ProcessPath and returns at once. Close only frees the
    ''' Process component's resources; it neither waits for nor stops the started process. A start
    ''' failure is reported in a message box.
    ''' </summary>
    Private Sub ShellandWait(ByVal ProcessPath As String)
        ' Launch a process.
        Try
            Dim openingprocess As New Process()
            openingprocess.StartInfo.FileName = ProcessPath
            openingprocess.Start()

            ' Free resources associated with this process.
            openingprocess.Close()

        Catch ex As Exception
            MessageBox.Show("Could not start process ", "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the version in the remote feed is newer than this assembly's version. It
    ''' downloads the feed to netsims.xml in the program folder, takes the first product/productinfo
    ''' node whose first child reads SwitchSim, and compares versions. No network, a failed download
    ''' or any exception during parsing or comparison gives False; the last two also show a message.
    ''' The fifth child's text is left in DwLink for the caller.
    ''' </summary>
    Private Function CheckExamEngineUpdates() As Boolean

        Dim xmldta, recname As String
        Dim recversion, recdate As String

        xmldta = ""
        Dim strxmfilepath As String = (App_path() & "\netsims.xml")
        ' Deleted first because GetFile opens its output with FileMode.OpenOrCreate, which does
        ' not truncate, so a longer leftover file would keep stale bytes after the new content.
        If File.Exists(strxmfilepath) = True Then
            File.Delete(strxmfilepath)
        End If
        Dim url As String = "https://updates.example/netsims.xml"
        Dim productversion As String = ""      'this will hold the latest version
        Dim projectversion As String = My.Application.Info.Version.ToString    'this variable will hold curret version from the assembly info file
        Try
            ' Without a network interface the function returns False silently, and the caller then
            ' reports the version as current.
            If NetworkInterface.GetIsNetworkAvailable = True Then

                If GetFile(url, strxmfilepath) Then

                    Dim xmlDoc As New XmlDocument
                    ' With no resolver, external DTDs and entities referenced by the downloaded
                    ' file are not fetched while loading.
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(strxmfilepath)

                    ' Children are read by position: 0 is the product name, 1 the version, 3 the
                    ' date and 4 the download link, so the feed's element order must match.
                    Dim nodeList As XmlNodeList = _
                        xmlDoc.SelectNodes("product/productinfo")

                    Dim nodis As XmlNode
                    For Each nodis In nodeList
                        recname = nodis.ChildNodes.Item(0).InnerText
                        ' Exit For keeps the first matching node; later SwitchSim entries are
                        ' ignored.
                        If recname = "SwitchSim" Then
                            productversion = nodis.ChildNodes.Item(1).InnerText
                            recdate = nodis.ChildNodes.Item(3).InnerText
                            DwLink = nodis.ChildNodes.Item(4).InnerText
                            Exit For
                        End If
                    Next
                    If File.Exists(strxmfilepath) = True Then
                        File.Delete(strxmfilepath)

                    End If
                Else
                    MsgBox("Unable to check for updates. Please try again later.", MsgBoxStyle.Information, "Check For Updates")
                    Return False
                End If

                Dim pver, pver1 As String
                pver = ""
                pver1 = ""
                Dim strveriinfo() As String
                Dim strveriinfo1() As String
                strveriinfo = Split(Trim(productversion), ".")
                strveriinfo1 = Split(Trim(projectversion), ".")
                ' Fewer than three parts, including the empty version left when no SwitchSim node
                ' was found, makes the index (1) or (2) throw, and the Catch turns that into
                ' False.
                pver = Trim(strveriinfo(0)).PadLeft(10, "0"c) & Trim(strveriinfo(1)).PadLeft(10, "0"c) & Trim(strveriinfo(2)).PadLeft(10, "0"c)
                pver1 = Trim(strveriinfo1(0)).PadLeft(10, "0"c) & Trim(strveriinfo1(1)).PadLeft(10, "0"c) & Trim(strveriinfo1(2)).PadLeft(10, "0"c)

                ' Equal strings give False, so the same version is never offered again.
                If pver > pver1 Then

                    Return True
                Else

                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Downloads the resource at the URL in filename into the local file newFile, returning True on
    ''' success and False on any exception. TLS 1.0, 1.1 and 1.2 are first enabled for the whole
    ''' process through ServicePointManager. The body is buffered in memory, up to the buffer's
    ''' length, before anything is written.
    ''' </summary>
    Private Function GetFile(ByVal filename As String, ByVal newFile As String) As Boolean
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

        Dim objRequest As HttpWebRequest
        Dim objResponse As HttpWebResponse = Nothing
        Dim input As IO.Stream
        objRequest = WebRequest.Create(filename)
        Try
            objResponse = CType(objRequest.GetResponse(), HttpWebResponse)

            input = objResponse.GetResponseStream()
            Dim bReadCount, bReadTotal, bRemaining As Integer
            Const bLen = 1000000
            ' bLen is the upper bound, so the buffer holds 1,000,001 bytes; reading stops at end
            ' of stream or once that many bytes are buffered.
            Dim bytes(bLen) As Byte
            bRemaining = bytes.Length
            bReadTotal = 0
            While bRemaining > 0
                ' Read may return fewer bytes than requested, so the loop keeps filling from
                ' offset bReadTotal until Read returns 0 or no room is left.
                bReadCount = input.Read(bytes, bReadTotal, bRemaining)
                If bReadCount = 0 Then Exit While
                bReadTotal += bReadCount
                bRemaining -= bReadCount
            End While
            ' Only the bytes actually read, bReadTotal of them, are written.
            Using output As New FileStream(newFile, IO.FileMode.OpenOrCreate, FileAccess.Write)
                output.Write(bytes, 0, bReadTotal)
                input.Close()

                output.Close()
            End Using
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Runs on both paths, so the response is closed even after an exception.
            If objResponse IsNot Nothing Then objResponse.Close()
        End Try

    End Function

    Private Sub mnuchecforupdates1_Click(sender As System.Object, e As System.EventArgs) Handles mnuchecforupdates1.Click
        Dim blnexamenginelatestversion As Boolean = False

        blnexamenginelatestversion = CheckExamEngineUpdates()

        If blnexamenginelatestversion = True Then
            Dim ret As MsgBoxResult = MsgBox("New version of Switch Simulator is available.Do you want to update now?", MsgBoxStyle.YesNo, "Updates Available")
            If ret = MsgBoxResult.Yes Then
                frmdownload.url = Trim(DwLink)
                frmdownload.ShowDialog()

                Me.Hide()

                If frmdownload.DwCancel = True Then
                    MsgBox("Download cancelled by user", MsgBoxStyle.Information, "Download Updates Cancelled")
                    Me.Show()
                Else
                    MsgBox("Closing the Switch Simulator for updation " + DownloadedFileLink, MsgBoxStyle.Information, "Closing Application")
                    Process.Start(Trim(DownloadedFileLink))
                    End
                End If

            End If
        Else
            MsgBox("You have latest Switch Simulator", MsgBoxStyle.Information, "Check For Updates")
        End If
    End Sub

    ''' <summary>
    ''' Backup: dumps both databases to XML, copies the user config files, then reports the folder.
    ''' The cisco backup must run first because it creates the backup folder that the juniper backup
    ''' writes into. mnubackuplabconf_Click repeats these steps.
    ''' </summary>
    Private Sub butbackuplabconf_Click(sender As System.Object, e As System.EventArgs) Handles butbackuplabconf.Click
        proctobackup_ciscoswitchsim()
        proctobackup_juniperswitchsim()
        copy_thefilesfrom_labconf_toprogdatapath()
        MsgBox("Backedup successfuly" & vbCrLf & "Backup files stored in the location:" & app_progdatapath())
        ' Each backup procedure also resets the cursor itself; this covers the file-copy step.
        Cursor = Cursors.Default
    End Sub

    Private Sub mnubackuplabconf_Click(sender As System.Object, e As System.EventArgs) Handles mnubackuplabconf.Click
        proctobackup_ciscoswitchsim()
        proctobackup_juniperswitchsim()
        copy_thefilesfrom_labconf_toprogdatapath()
        MsgBox("Backedup successfuly" & vbCrLf & "Backup files stored in the location:" & app_progdatapath())
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores the cisco data first, then the juniper data. Only the juniper restore copies the
    ''' config files back and reports success or failure.
    ''' </summary>
    Private Sub mnurestorelabconf_Click(sender As System.Object, e As System.EventArgs) Handles mnurestorelabconf.Click

        proctorestore_ciscobackup()
        proctorestore_juniperbackup()
        Cursor = Cursors.Default
    End Sub

    Private Sub butrestorelabconf_Click(sender As System.Object, e As System.EventArgs) Handles butrestorelabconf.Click
        proctorestore_ciscobackup()
        proctorestore_juniperbackup()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Dumps twelve lab tables from switch_simulator_db.mdb into cisco_backup.xml in the backup
    ''' folder. If Open fails, the error is shown and the procedure returns before anything is
    ''' written. Tables are read through the shared cmdsel into the shared ds, written with
    ''' WriteXml, then removed so the juniper backup starts from an empty dataset.
    ''' </summary>
    Private Sub proctobackup_ciscoswitchsim()

        Cursor = Cursors.WaitCursor
        Dim oConn As OleDbConnection = Nothing
        Try
            ' Jet 4.0 OLE DB provider opening the password-protected .mdb in the program folder;
            ' the update procedures build the same string.
            oConn = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Cursor = Cursors.Default
            Exit Sub
        End Try


        Try
        ' Every proctoadd_dataset call reads through this connection via cmdsel.
        cmdsel.Connection = oConn

        ' Restore looks tables up by these names, so they must match the names used in
        ' proctorestore_ciscobackup and proctorestore_juniperbackup.
        proctoadd_dataset("Lab_Exercises")
        proctoadd_dataset("Lab_Answers")
        proctoadd_dataset("LabConsole_Answers")
        proctoadd_dataset("Lab_GUIExercises")
        proctoadd_dataset("Lab_GUIAnswers")
        proctoadd_dataset("LabGUI_CorAnswers")

        proctoadd_dataset("Lab_DemoExercises")
        proctoadd_dataset("Lab_DemoAnswers")
        proctoadd_dataset("LabDemoConsole_Answers")
        proctoadd_dataset("Lab_DemoGUIExercises")
        proctoadd_dataset("Lab_DemoGUIAnswers")
        proctoadd_dataset("LabDemoGUI_CorAnswers")

        ' Both levels of the folder that app_progdatapath returns are created here;
        ' proctobackup_juniperswitchsim does not create them.
        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\user_backup") = False Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\user_backup")
        End If

        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\user_backup\ce-switchsim") = False Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\user_backup\ce-switchsim")
        End If

        ' WriteXml with only a path writes data without a schema, so on restore ReadXml infers the
        ' tables and reads every column back as text.
        ds.WriteXml(app_progdatapath() & "\cisco_backup.xml")
        ' The tables must be removed, not just emptied: adding the same table names during the
        ' next backup would otherwise raise a duplicate-name error. ds.Clear afterwards only
        ' removes rows.
        ds.Tables.Clear()
        ds.Clear()
        ds.Dispose()



        Finally
            ' Closes the connection whether or not a read or the write failed; any exception still
            ' propagates to the click handler.
            oConn.Close()
        End Try

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same dump for junos_switchsim.mdb into juniper_backup.xml, sharing cmdsel and ds, into a
    ''' backup folder that must already exist.
    ''' </summary>
    Private Sub proctobackup_juniperswitchsim()
        Cursor = Cursors.WaitCursor
        Dim oConn As OleDbConnection = Nothing
        Try
            oConn = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Cursor = Cursors.Default
            Exit Sub
        End Try


        Try
        cmdsel.Connection = oConn

        proctoadd_dataset("Lab_Exercises")
        proctoadd_dataset("Lab_Answers")
        proctoadd_dataset("LabConsole_Answers")
        proctoadd_dataset("Lab_GUIExercises")
        proctoadd_dataset("Lab_GUIAnswers")
        proctoadd_dataset("LabGUI_CorAnswers")

        proctoadd_dataset("Lab_DemoExercises")
        proctoadd_dataset("Lab_DemoAnswers")
        proctoadd_dataset("LabDemoConsole_Answers")
        proctoadd_dataset("Lab_DemoGUIExercises")
        proctoadd_dataset("Lab_DemoGUIAnswers")
        proctoadd_dataset("LabDemoGUI_CorAnswers")

        ds.WriteXml(app_progdatapath() & "\juniper_backup.xml")
        ds.Tables.Clear()
        ds.Clear()
        ds.Dispose()

        Finally
            oConn.Close()
        End Try

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reads the whole of table strtblname into a new DataTable, names it after the table and adds
    ''' it to ds. The name is joined into the SQL text, so callers pass only the fixed table names.
    ''' cmdsel.Connection must already be open.
    ''' </summary>
    Private Sub proctoadd_dataset(strtblname As String)
        cmdsel.CommandText = "select * from " & strtblname
        Dim da As OleDbDataAdapter
        da = New OleDbDataAdapter(cmdsel)
        Dim dt As DataTable = New DataTable
        da.Fill(dt)
        ' The table name becomes the XML element name in the backup file, which is how restore
        ' finds each table again.
        dt.TableName = strtblname
        ds.Tables.Add(dt)


    End Sub

    ''' <summary>
    ''' Backup root: the ce-switchsim folder under user_backup in the common application-data
    ''' folder, which all users share. Both XML files and the copied config folders live here. The
    ''' return type is unspecified, so it returns Object, and callers concatenate it as a string.
    ''' </summary>
    Private Function app_progdatapath()
        Dim strpath As String
        strpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\user_backup\ce-switchsim"
        Return strpath
    End Function

    ''' <summary>
    ''' Copies every non-.xml file from the program's user_conf and user_guiconf folders into
    ''' folders of the same names under the backup root, replacing files already there. The
    ''' extension test is case-sensitive, so a file ending in .XML is copied.
    ''' </summary>
    Private Sub copy_thefilesfrom_labconf_toprogdatapath()

        Dim sourcePath As String = (App_path() & "\user_conf\")
        Dim targetPath As String

        If Directory.Exists(app_progdatapath() & "\userconf") = False Then
            Directory.CreateDirectory(app_progdatapath() & "\user_conf")
        End If

        targetPath = app_progdatapath() & "\user_conf\"

        ' To copy a file to another location and 
        ' overwrite the destination file if it already exists.
        Dim extname As String
        ' GetFiles lists only the top level of the folder; subfolders are not copied.
        For Each filepath As String In Directory.GetFiles(sourcePath)
            Dim fileName As String = Path.GetFileName(filepath)
            Dim destFile As String = Path.Combine(targetPath, fileName)

            extname = Path.GetExtension(filepath)
            If extname <> ".xml" Then

                ' Delete then Copy, because File.Copy without the overwrite argument throws when
                ' the target exists.
                If Not File.Exists(destFile) Then
                    File.Copy(filepath, destFile)
                ElseIf File.Exists(destFile) Then
                    File.Delete(destFile)
                    File.Copy(filepath, destFile)
                End If
            End If


        Next

        ' Second pass, the same copy for the GUI configuration folder.
        sourcePath = (App_path() & "\user_guiconf\")


        If Directory.Exists(app_progdatapath() & "\user_guiconf") = False Then
            Directory.CreateDirectory(app_progdatapath() & "\user_guiconf")
        End If

        targetPath = app_progdatapath() & "\user_guiconf\"

        ' To copy a file to another location and 
        ' overwrite the destination file if it already exists.
        For Each filepath As String In Directory.GetFiles(sourcePath)
            Dim fileName As String = Path.GetFileName(filepath)
            Dim destFile As String = Path.Combine(targetPath, fileName)

            extname = Path.GetExtension(filepath)
            If extname <> ".xml" Then

                If Not File.Exists(destFile) Then
                    File.Copy(filepath, destFile)
                ElseIf File.Exists(destFile) Then
                    File.Delete(destFile)
                    File.Copy(filepath, destFile)
                End If
            End If


        Next


    End Sub
    ''' <summary>
    ''' Restores the cisco database from cisco_backup.xml. Each of the twelve tables goes to its own
    ''' update procedure with "cisco", which selects the connection, and then its rows are dropped
    ''' from the in-memory copy. Without the backup file it only resets the cursor and shows
    ''' nothing.
    ''' </summary>
    Private Sub proctorestore_ciscobackup()
        Dim knh As DataTable
        Dim dskn As DataSet
        Cursor = Cursors.WaitCursor
        dskn = New DataSet
        knh = New DataTable
        If File.Exists(app_progdatapath() & "\cisco_backup.xml") = True Then
            dskn.ReadXml(app_progdatapath() & "\cisco_backup.xml")

            ' Tables are looked up by the names proctoadd_dataset gave them during backup.
            knh = dskn.Tables("Lab_Exercises")
            proctoupdate_Lab_Exercisestable(knh, "cisco")
            ' Clears only the in-memory copy after its update; the database rows just written stay
            ' as they are.
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_Answers")
            proctoupdate_Lab_Answerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("LabConsole_Answers")
            proctoupdate_LabConsole_Answerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_GUIExercises")
            proctoupdate_Lab_GUIExercisestable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_GUIAnswers")
            proctoupdate_Lab_GUIAnswerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("LabGUI_CorAnswers")
            proctoupdate_LabGUI_CorAnswerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoExercises")
            proctoupdate_Lab_DemoExercisestable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoAnswers")
            proctoupdate_Lab_DemoAnswerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("LabDemoConsole_Answers")
            proctoupdate_LabDemoConsole_Answerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoGUIExercises")
            proctoupdate_Lab_DemoGUIExercisestable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoGUIAnswers")
            proctoupdate_Lab_DemoGUIAnswerstable(knh, "cisco")
            knh.Rows.Clear()

            knh = dskn.Tables("LabDemoGUI_CorAnswers")
            proctoupdate_LabDemoGUI_CorAnswerstable(knh, "cisco")
        Else
            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Juniper counterpart of proctorestore_ciscobackup. After the twelve tables it also copies the
    ''' backed-up config files back, and it is the only restore step that reports the outcome.
    ''' </summary>
    Private Sub proctorestore_juniperbackup()
        Dim knh As DataTable
        Dim dskn As DataSet
        Cursor = Cursors.WaitCursor
        dskn = New DataSet
        knh = New DataTable
        If File.Exists(app_progdatapath() & "\juniper_backup.xml") = True Then
            dskn.ReadXml(app_progdatapath() & "\juniper_backup.xml")

            knh = dskn.Tables("Lab_Exercises")
            proctoupdate_Lab_Exercisestable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_Answers")
            proctoupdate_Lab_Answerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("LabConsole_Answers")
            proctoupdate_LabConsole_Answerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_GUIExercises")
            proctoupdate_Lab_GUIExercisestable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_GUIAnswers")
            proctoupdate_Lab_GUIAnswerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("LabGUI_CorAnswers")
            proctoupdate_LabGUI_CorAnswerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoExercises")
            proctoupdate_Lab_DemoExercisestable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoAnswers")
            proctoupdate_Lab_DemoAnswerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("LabDemoConsole_Answers")
            proctoupdate_LabDemoConsole_Answerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoGUIExercises")
            proctoupdate_Lab_DemoGUIExercisestable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("Lab_DemoGUIAnswers")
            proctoupdate_Lab_DemoGUIAnswerstable(knh, "juniper")
            knh.Rows.Clear()

            knh = dskn.Tables("LabDemoGUI_CorAnswers")
            proctoupdate_LabDemoGUI_CorAnswerstable(knh, "juniper")

            ' Config files are restored only after the juniper tables, so a missing
            ' juniper_backup.xml skips the config files too.
            procto_restore_configfiles()
            MsgBox("Lab configuration restored successfuly")
        Else
            MsgBox("Could not restore ,backup files not exists")
            Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Writes saved progress back into Lab_Exercises with one parameterised UPDATE per backup row,
    ''' matched on labind, setting last_attempted, lab_completed, lab_bookmarked and
    ''' lab_conf_filename. strtmptext picks the database, "cisco" or "juniper"; any other value
    ''' leaves the connection string empty, so Open fails and a message box is shown. A backup row
    ''' with no matching labind changes nothing, and no rows are inserted.
    ''' </summary>
    Private Sub proctoupdate_Lab_Exercisestable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As Boolean
        Dim stdev1 As Boolean
        Dim stemail As Boolean
        Dim stpagename As String
        Dim stpagename1 As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            ' Values arrive as text from the inferred XML schema. Assigning them to Integer and
            ' Boolean relies on VB's implicit conversion, for example "12" becomes 12 and "true"
            ' becomes True.
            stlabind = kkrow("labind")
            stdev = kkrow("last_attempted")
            stdev1 = kkrow("lab_completed")
            stemail = kkrow("lab_reset")
            stpagename = kkrow("lab_conf_filename")
            stpagename1 = kkrow("lab_bookmarked")



            ' OleDb ignores parameter names and binds ? placeholders by position, so the
            ' AddWithValue calls must follow the placeholder order: last_attempted, lab_completed,
            ' lab_bookmarked, lab_conf_filename, then labind.
            cmdupdate = New OleDbCommand("update Lab_Exercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", oConn)
            cmdupdate.Parameters.AddWithValue("@last_attempted", stdev)
            cmdupdate.Parameters.AddWithValue("@lab_completed", stdev1)
            cmdupdate.Parameters.AddWithValue("@lab_bookmarked", stpagename1)
            cmdupdate.Parameters.AddWithValue("@lab_conf_filename", stpagename)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.ExecuteNonQuery()
        Next
        ' The connection is opened once per table and closed after the last row.
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Restores labsuccess in Lab_Answers, matching each row on labind and devname.
    ''' </summary>
    Private Sub proctoupdate_Lab_Answerstable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As String

        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("devname")
            stemail = kkrow("labsuccess")



            cmdupdate = New OleDbCommand("update Lab_Answers set labsuccess=? where labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@labsuccess", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Restores userans in LabConsole_Answers, matched on command, labind and devname. The backup's
    ''' column names Command and DevName are read in that capitalisation, which DataRow lookup
    ''' accepts without regard to case.
    ''' </summary>
    Private Sub proctoupdate_LabConsole_Answerstable(dttable As DataTable, strtmptext As String)
        Dim stlabind As Integer
        Dim stdev As String
        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim stcommand As String
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stcommand = kkrow("Command")
            stdev = kkrow("DevName")
            stemail = kkrow("userans")


            ' Positional binding again: userans, command, labind, devname, in the order the
            ' placeholders appear.
            cmdupdate = New OleDbCommand("update LabConsole_Answers set userans=? where command=? and labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@userans", stemail)
            cmdupdate.Parameters.AddWithValue("@command", stcommand)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()

    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, for Lab_GUIExercises.
    ''' </summary>
    Private Sub proctoupdate_Lab_GUIExercisestable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As Boolean
        Dim stdev1 As Boolean
        Dim stemail As Boolean
        Dim stpagename As String
        Dim stpagename1 As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("last_attempted")
            stdev1 = kkrow("lab_completed")
            stemail = kkrow("lab_reset")
            stpagename = kkrow("lab_conf_filename")
            stpagename1 = kkrow("lab_bookmarked")



            cmdupdate = New OleDbCommand("update Lab_GUIExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", oConn)
            cmdupdate.Parameters.AddWithValue("@last_attempted", stdev)
            cmdupdate.Parameters.AddWithValue("@lab_completed", stdev1)
            cmdupdate.Parameters.AddWithValue("@lab_bookmarked", stpagename1)
            cmdupdate.Parameters.AddWithValue("@lab_conf_filename", stpagename)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()

    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, for Lab_GUIAnswers.
    ''' </summary>
    Private Sub proctoupdate_Lab_GUIAnswerstable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As String

        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("devname")
            stemail = kkrow("labsuccess")



            cmdupdate = New OleDbCommand("update Lab_GUIAnswers set labsuccess=? where labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@labsuccess", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()
    End Sub
    ''' <summary>
    ''' Restores userans in LabGUI_CorAnswers, matched on labind, devname and corans; parameters
    ''' follow that WHERE order after userans.
    ''' </summary>
    Private Sub proctoupdate_LabGUI_CorAnswerstable(dttable As DataTable, strtmptext As String)
        Dim stlabind As Integer
        Dim stdev As String
        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim stcommand As String
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stcommand = kkrow("corans")
            stdev = kkrow("devname")
            stemail = kkrow("userans")


            cmdupdate = New OleDbCommand("update LabGUI_CorAnswers set userans=? where labind=? and devname=? and corans=?", oConn)
            cmdupdate.Parameters.AddWithValue("@userans", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.Parameters.AddWithValue("@corans", stcommand)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()

    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, for Lab_DemoExercises.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoExercisestable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As Boolean
        Dim stdev1 As Boolean
        Dim stemail As Boolean
        Dim stpagename As String
        Dim stpagename1 As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("last_attempted")
            stdev1 = kkrow("lab_completed")
            stemail = kkrow("lab_reset")
            stpagename = kkrow("lab_conf_filename")
            stpagename1 = kkrow("lab_bookmarked")



            cmdupdate = New OleDbCommand("update Lab_DemoExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", oConn)
            cmdupdate.Parameters.AddWithValue("@last_attempted", stdev)
            cmdupdate.Parameters.AddWithValue("@lab_completed", stdev1)
            cmdupdate.Parameters.AddWithValue("@lab_bookmarked", stpagename1)
            cmdupdate.Parameters.AddWithValue("@lab_conf_filename", stpagename)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()
    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, for Lab_DemoAnswers.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoAnswerstable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As String

        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("devname")
            stemail = kkrow("labsuccess")



            cmdupdate = New OleDbCommand("update Lab_DemoAnswers set labsuccess=? where labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@labsuccess", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()


    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_LabConsole_Answerstable, for LabDemoConsole_Answers.
    ''' </summary>
    Private Sub proctoupdate_LabDemoConsole_Answerstable(dttable As DataTable, strtmptext As String)
        Dim stlabind As Integer
        Dim stdev As String
        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim stcommand As String
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stcommand = kkrow("Command")
            stdev = kkrow("DevName")
            stemail = kkrow("userans")


            cmdupdate = New OleDbCommand("update LabDemoConsole_Answers set userans=? where command=? and labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@userans", stemail)
            cmdupdate.Parameters.AddWithValue("@command", stcommand)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()

    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, for Lab_DemoGUIExercises.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoGUIExercisestable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As Boolean
        Dim stdev1 As Boolean
        Dim stemail As Boolean
        Dim stpagename As String
        Dim stpagename1 As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("last_attempted")
            stdev1 = kkrow("lab_completed")
            stemail = kkrow("lab_reset")
            stpagename = kkrow("lab_conf_filename")
            stpagename1 = kkrow("lab_bookmarked")



            cmdupdate = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", oConn)
            cmdupdate.Parameters.AddWithValue("@last_attempted", stdev)
            cmdupdate.Parameters.AddWithValue("@lab_completed", stdev1)
            cmdupdate.Parameters.AddWithValue("@lab_bookmarked", stpagename1)
            cmdupdate.Parameters.AddWithValue("@lab_conf_filename", stpagename)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()

    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, for Lab_DemoGUIAnswers.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoGUIAnswerstable(dttable As DataTable, strtmptext As String)
        Dim stlabind As Integer
        Dim stdev As String

        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stdev = kkrow("devname")
            stemail = kkrow("labsuccess")



            cmdupdate = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=? where labind=? and devname=?", oConn)
            cmdupdate.Parameters.AddWithValue("@labsuccess", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()
    End Sub
    ''' <summary>
    ''' Same restore as proctoupdate_LabGUI_CorAnswerstable, for LabDemoGUI_CorAnswers.
    ''' </summary>
    Private Sub proctoupdate_LabDemoGUI_CorAnswerstable(dttable As DataTable, strtmptext As String)

        Dim stlabind As Integer
        Dim stdev As String
        Dim stemail As Boolean
        Dim cmdupdate As OleDbCommand
        Dim stcommand As String
        Dim oConn As OleDbConnection = Nothing
        Dim strsqlpath As String = ""
        If strtmptext = "cisco" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_CISCO_DB_PASSWORD")
        ElseIf strtmptext = "juniper" Then
            strsqlpath = ("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_JUNIPER_DB_PASSWORD")
        End If
        Try
            oConn = New OleDbConnection(strsqlpath)

            oConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For Each kkrow As DataRow In dttable.Rows
            stlabind = kkrow("labind")
            stcommand = kkrow("corans")
            stdev = kkrow("devname")
            stemail = kkrow("userans")


            cmdupdate = New OleDbCommand("update LabDemoGUI_CorAnswers set userans=? where labind=? and devname=? and corans=?", oConn)
            cmdupdate.Parameters.AddWithValue("@userans", stemail)
            cmdupdate.Parameters.AddWithValue("@labind", stlabind)
            cmdupdate.Parameters.AddWithValue("@devname", stdev)
            cmdupdate.Parameters.AddWithValue("@corans", stcommand)
            cmdupdate.ExecuteNonQuery()
        Next
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Reverse of copy_thefilesfrom_labconf_toprogdatapath: copies non-.xml files from the backup's
    ''' user_conf and user_guiconf into the program's folders of the same names, replacing existing
    ''' files. Each half is skipped when its backup folder does not exist.
    ''' </summary>
    Private Sub procto_restore_configfiles()
        Dim sourcePath As String = (app_progdatapath() & "\user_conf\")
        Dim targetPath As String = (App_path() & "\user_conf\")
        ' To copy a file to another location and 
        ' overwrite the destination file if it already exists.
        Dim extname As String = ""
        If Directory.Exists(app_progdatapath() & "\user_conf") = True Then
            For Each filepath As String In Directory.GetFiles(sourcePath)
                Dim fileName As String = Path.GetFileName(filepath)
                Dim destFile As String = Path.Combine(targetPath, fileName)

                extname = Path.GetExtension(filepath)
                If extname <> ".xml" Then

                    If Not File.Exists(destFile) Then
                        File.Copy(filepath, destFile)
                    ElseIf File.Exists(destFile) Then
                        File.Delete(destFile)
                        File.Copy(filepath, destFile)
                    End If
                End If


            Next
        End If

        sourcePath = (app_progdatapath() & "\user_guiconf\")
        targetPath = (App_path() & "\user_guiconf\")

        ' To copy a file to another location and 
        ' overwrite the destination file if it already exists.
        If Directory.Exists(app_progdatapath() & "\user_guiconf") = True Then
            For Each filepath As String In Directory.GetFiles(sourcePath)
                Dim fileName As String = Path.GetFileName(filepath)
                Dim destFile As String = Path.Combine(targetPath, fileName)

                extname = Path.GetExtension(filepath)
                If extname <> ".xml" Then

                    If Not File.Exists(destFile) Then
                        File.Copy(filepath, destFile)
                    ElseIf File.Exists(destFile) Then
                        File.Delete(destFile)
                        File.Copy(filepath, destFile)
                    End If
                End If


            Next
        End If

    End Sub

    ''' <summary>
    ''' Hover hint for the backup menu item, shown in the owner-drawn panel.
    ''' </summary>
    Private Sub mnubackuplabconf_MouseHover(sender As Object, e As EventArgs) Handles mnubackuplabconf.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Allows to take full backup of Lab configuration."
    End Sub

    ''' <summary>
    ''' Hover hint for the restore menu item.
    ''' </summary>
    Private Sub mnurestorelabconf_MouseHover(sender As Object, e As EventArgs) Handles mnurestorelabconf.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Allows to restore lab configuration from previous backup file."
    End Sub
End Class
