' Shows a tree of demo switch lab exercises, keeps each lab's completion and bookmark state in one
' of two Jet databases, and displays a lab manual in an embedded PDF viewer. On load the form
' restores its window placement from the registry, creates a working folder under common
' application data, decrypts the manual to a PDF, builds the tree, colours each lab node from the
' database and opens the manual. Which database a lab uses depends on the extension of its path in
' load_labs_demo.txt: "exp" selects switch_simulator_db.mdb and "jcf" selects junos_switchsim.mdb.
' The mouse-click handler writes shared variables such as strparentnode, strparentnode1 and
' lab_name and sets the context menu texts, and the menu handlers then read those values and
' texts, so a click must come before any menu action. When the user closes the form, the working
' folder is deleted and the global lab counters are cleared.
#Region "imports"
Imports System
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
#End Region
Public Class frmlabs
#Region "Declaration of variables"
    ''' <summary>
    ''' Path holders for the cipher routine; decrypt_pdffile sets strFileToDecrypt just before it
    ''' passes that path to EncryptOrDecryptFile.
    ''' </summary>
    Dim strFileToEncrypt, strFileToDecrypt, strOutputEncrypt, strOutputDecrypt As String
    ''' <summary>
    ''' Input and output streams for EncryptOrDecryptFile; that method opens both at its start and
    ''' closes both at its end, so no handle stays open between calls that finish normally.
    ''' </summary>
    Dim fsInput As System.IO.FileStream
    Dim fsOutput As System.IO.FileStream
    ''' <summary>
    ''' Chooses whether EncryptOrDecryptFile wraps the output stream with an encryptor or a
    ''' decryptor; the numeric values 1 and 2 are only used in that Select Case.
    ''' </summary>
    Private Enum CryptoAction
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum
    ''' <summary>
    ''' Cleared at the start of every SearchTheTreeView call.
    ''' </summary>
    Private NodesThatMatch As New List(Of TreeNode)
    ''' <summary>
    ''' PDF viewer control; procto_disp_labmanual creates it at load and docks it in Panel2, and
    ''' View_LabManual later calls setNamedDest on it, so it must exist before any lab is viewed.
    ''' </summary>
    Private adobereader As AxAcroPDFLib.AxAcroPDF 'added

#End Region
#Region "Form activate"
    ''' <summary>
    ''' When the form is activated again, for example after the load dialog or the simulator hands
    ''' focus back, the node for gintlabind is recoloured so that any change in its completion state
    ''' shows up. Nothing happens if no tree node is selected.
    ''' </summary>
    Private Sub frmlabs_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If trlabexercise.SelectedNode IsNot Nothing Then
            proctochange_forecolorof_particularnode()
        End If
    End Sub
#End Region
#Region "Form closing"
    Private Sub frmlabs_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Window placement is saved for every close reason, and this happens before the user-close
        ' branch removes controls and disposes the form.
        save_formsettingstoregistry()
        ' Only a close started by the user tears down state here; for any other close reason the
        ' globals and the working folder are left as they are.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
                ' Deletes the folder that procto_create_directory made at load, together with
                ' everything in it, and then clears the global lab counters so that the next time
                ' the form opens it starts with no lab in progress.
                procto_deleteafile()
                gintlabcomplete = 0
                gintlabind = 0
                gintprevlabind = 0
                intlabattemptedcnt = 0
                gblnlabsuccess = False
                Me.Controls.Remove(adobereader)
                Me.controls.remove(trlabexercise)
                Me.Controls.remove(tablelayoutpanel1)
                Me.Dispose()
        End Select
    End Sub
#End Region
#Region "To delete a file"
    ''' <summary>
    ''' Deletes the whole working folder recursively. Any failure, such as a file still in use, is
    ''' shown in a message box and not rethrown, so the close continues.
    ''' </summary>
    Private Sub procto_deleteafile()
        Try
            Dim strtmpfile As String

            strtmpfile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\switchsimforciscojuniper"
            If Directory.Exists(strtmpfile) Then
                Directory.Delete(strtmpfile, True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region
#Region "function to check for simulator open"
    ''' <summary>
    ''' Runs a query on the shared connection con and reads at most one row from tempswitchsims. No
    ''' value from that row is stored, and the reader is closed before returning, which leaves con
    ''' free for the next command.
    ''' </summary>
    Private Sub checkfor_simulatoropen()
        Dim mycommand As OleDbCommand
        mycommand = New OleDbCommand("select * from tempswitchsims", con)
        Dim odr_switchsims As OleDbDataReader
        odr_switchsims = mycommand.ExecuteReader
        If odr_switchsims.HasRows = True Then
            odr_switchsims.Read()
        End If
        odr_switchsims.Close()
    End Sub
#End Region
#Region "shared procedure to save form Settings in the registry"
    ''' <summary>
    ''' The Max value uses the same numbers as FormWindowState: 2 for maximized and 0 for normal.
    ''' Bounds are written only in the normal state, so a maximized or minimized close keeps the
    ''' bounds from the last normal session.
    ''' </summary>
    Private Sub save_formsettingstoregistry()
        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Max", 2)
        Else '2=maximized
            If Me.WindowState = FormWindowState.Normal Then
                SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Left", CStr(Me.Left))
                SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Top", CStr(Me.Top))
                SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Width", CStr(Me.Width))
                SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Height", CStr(Me.Height))
                SaveSetting("CiscoJunos_SwitchSim", "frmlabs", "Max", 0) '0=normal state
            Else '1=minimized state, we don't need to save it, only the location if in normal state when minimized
            End If
        End If
    End Sub
#End Region
#Region "shared procedure to restore form Settings from the registry"
    
    ''' <summary>
    ''' GetSetting returns "" when a key is missing, and that is how this method detects that
    ''' nothing has been saved. For example, Max="0", Left="120", Top="80", Width="900" and
    ''' Height="600" restores a normal window at those bounds, while Max="2" only maximizes the
    ''' window and leaves the designer bounds in place.
    ''' </summary>
    Private Sub restore_formsettings()
        Dim SavedLeft, SavedTop, SavedWidth, SavedHeight, SavedMaximized As String
        SavedLeft = GetSetting("CiscoJunos_SwitchSim", "frmlabs", "Left", "")
        SavedTop = GetSetting("CiscoJunos_SwitchSim", "frmlabs", "Top", "")
        SavedWidth = GetSetting("CiscoJunos_SwitchSim", "frmlabs", "Width", "")
        SavedHeight = GetSetting("CiscoJunos_SwitchSim", "frmlabs", "Height", "")
        SavedMaximized = GetSetting("CiscoJunos_SwitchSim", "frmlabs", "Max", "")
        If SavedMaximized = "" Then 'no settings exist
        Else 'restore the stored settings
            ' CDbl turns the stored text back into a number so it can be compared with the enum
            ' value. A stored "1" (minimized) falls into the branch that does nothing, so the form
            ' never opens minimized.
            If CDbl(SavedMaximized) = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf CDbl(SavedMaximized) = FormWindowState.Minimized Then 'unlikely
            Else 'restore to normal
                ' The method exits only when all four bounds are empty; the bounds are always
                ' written together with Max="0", so in normal use they are either all present or
                ' all missing.
                If SavedLeft = "" And SavedTop = "" And SavedWidth = "" And SavedHeight = "" Then Exit Sub 'do nothing, if no setttings exist in the registry, don't change anything
                Me.Left = CInt(SavedLeft)
                Me.Top = CInt(SavedTop)
                Me.Width = CInt(SavedWidth)
                Me.Height = CInt(SavedHeight)
            End If
        End If
    End Sub
#End Region
#Region "Form load"
    ''' <summary>
    ''' The order here matters. decrypt_pdffile writes the PDF to app_path1 and
    ''' procto_disp_labmanual loads it from that same path, so decryption must come first. The tree
    ''' must be filled before procto_changeforecolor_oftreenode can colour its nodes.
    ''' </summary>
    Private Sub frmlabs_Load(sender As Object, e As EventArgs) Handles Me.Load
        restore_formsettings()
        procto_create_directory()
        decrypt_pdffile()
        proctoadd_labnametotreeviewcontrol()
        procto_changeforecolor_oftreenode()
        procto_disp_labmanual()
        trlabexercise.CollapseAll()
    End Sub
#End Region
#Region "To decrypt file"

    ''' <summary>
    ''' Decrypts the shipped encrypted manual from App_path into a plain PDF under app_path1,
    ''' overwriting any earlier copy. The key and IV must come from the same password that was used
    ''' to encrypt the file; otherwise the padding check fails and a CryptographicException is
    ''' raised when the stream is closed.
    ''' </summary>
    Private Sub decrypt_pdffile()
        Dim strtmppath As String
        Dim bytKey() As Byte
        Dim bytIV() As Byte

        strtmppath = app_path1() & "\Switching-Manual-Demo.pdf"
        bytKey = CreateKey("<pdf-password>")
        bytIV = CreateIV("<pdf-password>")
        strFileToDecrypt = App_path() & "\Switching-Manual-Demo_pdf.encrypt"
        EncryptOrDecryptFile(strFileToDecrypt, strtmppath, bytKey, bytIV, CryptoAction.ActionDecrypt)
    End Sub
    ''' <summary>
    ''' Copies the input file through a CryptoStream that wraps the output file, in chunks of up to
    ''' 4096 bytes. RijndaelManaged uses its defaults here: a 128-bit block, CBC mode and PKCS7
    ''' padding. A 32-byte key gives a 256-bit key size, and the 16-byte IV matches the block size.
    ''' </summary>
    Private Sub EncryptOrDecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal bytKey() As Byte, ByVal bytIV() As Byte, ByVal Direction As CryptoAction)

        fsInput = New System.IO.FileStream(strInputFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        fsOutput = New System.IO.FileStream(strOutputFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
        ' OpenOrCreate keeps any existing content, so the file is cut to zero length first;
        ' without this, a shorter result would leave stale trailing bytes from the previous copy
        ' in the PDF.
        fsOutput.SetLength(0)

        ' In VB the bound is the upper index, so this array has 4097 elements; each Read asks for
        ' at most 4096 bytes, which means the last slot is never filled.
        Dim bytBuffer(4096) As Byte
        Dim lngBytesProcessed As Long = 0
        Dim lngFileLength As Long = fsInput.Length
        Dim intBytesInCurrentBlock As Integer

        Dim csCryptoStream As CryptoStream = Nothing
        Dim cspRijndael As New System.Security.Cryptography.RijndaelManaged

        Select Case Direction
        Case CryptoAction.ActionEncrypt
            csCryptoStream = New CryptoStream(fsOutput, _
                cspRijndael.CreateEncryptor(bytKey, bytIV), _
                CryptoStreamMode.Write)

        Case CryptoAction.ActionDecrypt
            csCryptoStream = New CryptoStream(fsOutput, _
                cspRijndael.CreateDecryptor(bytKey, bytIV), _
                CryptoStreamMode.Write)

        End Select

        ' The loop runs until the byte count taken at the start has been read. For example, a
        ' 10000-byte input is read in chunks of 4096, 4096 and 1808 bytes before the loop ends.
        While lngBytesProcessed < lngFileLength
            intBytesInCurrentBlock = fsInput.Read(bytBuffer, 0, 4096)

            csCryptoStream.Write(bytBuffer, 0, intBytesInCurrentBlock)
            lngBytesProcessed = lngBytesProcessed + CLng(intBytesInCurrentBlock)
        End While

        ' Closing the CryptoStream writes the final block. On encryption it adds the padding, and
        ' on decryption it checks and strips the padding, which is where a wrong key first shows
        ' up as an error.
        csCryptoStream.Close()
        fsInput.Close()
        fsOutput.Close()

    End Sub
#End Region
#Region "To create encryption key"

    ''' <summary>
    ''' Derives a key from the password with PBKDF2 (Rfc2898DeriveBytes) and the eight ASCII bytes
    ''' of "salt1234". Because both the salt and the iteration count are the same on every call, the
    ''' same password always gives the same 32 bytes, and that is what lets the manual be decrypted
    ''' at run time.
    ''' </summary>
    Private Function CreateKey(ByVal strPassword As String) As Byte()

        Dim bytKey() As Byte
        Dim bytSalt() As Byte = System.Text.Encoding.ASCII.GetBytes("salt1234")
        Dim pdb As New System.Security.Cryptography.Rfc2898DeriveBytes(strPassword, bytSalt)
        bytKey = pdb.GetBytes(32)
        Return bytKey
    End Function
#End Region
#Region "To create Initialization Vector"
    ''' <summary>
    ''' Uses the same password and salt as CreateKey but takes only 16 bytes, which is the Rijndael
    ''' block size that RijndaelManaged expects for its IV by default.
    ''' </summary>
    Private Function CreateIV(ByVal strPassword As String) As Byte()


        Dim bytIV() As Byte
        Dim bytSalt() As Byte = System.Text.Encoding.ASCII.GetBytes("salt1234")
        Dim pdb As New System.Security.Cryptography.Rfc2898DeriveBytes(strPassword, bytSalt)
        bytIV = pdb.GetBytes(16)
        Return bytIV
    End Function

#End Region
#Region "To create directory"
    ''' <summary>
    ''' Creates CommonApplicationData\switchsimforciscojuniper if it does not exist yet;
    ''' procto_deleteafile removes that same path when the user closes the form.
    ''' </summary>
    Private Sub procto_create_directory()
        If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\switchsimforciscojuniper") Then

            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\switchsimforciscojuniper")

        End If
    End Sub
#End Region
#Region "Node click event"
 
    ''' <summary>
    ''' Handles every click on a tree node. A right click sets up the context menu for the kind of
    ''' node clicked: a section root, a vendor group under a section, or a single lab. A left click
    ''' on a lab opens the view-and-load dialog. strparentnode1 is cleared at the start of each
    ''' click, so section-wide handlers see "" unless a vendor group node was right-clicked.
    ''' </summary>
    Private Sub trlabexercise_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trlabexercise.NodeMouseClick
        strparentnode1 = ""
        trlabexercise.SelectedNode = e.Node
        trlabexercise.select()
        ' Set first to the clicked node's own text. For any node that has a parent it is
        ' overwritten with the parent's text below, so for a root or group node the text stays the
        ' node's own.
        strparentnode = e.Node.Text
        If e.Button = MouseButtons.Right Then 'added new
            Dim pnt3 As Point = New Point(e.X, e.Y)
            ' A right click on a root node offers only section-wide actions. View and Load are
            ' disabled, and the reset and bookmark captions come from scans of every lab under the
            ' root whose text equals strparentnode.
            If e.Node.Parent Is Nothing Then 'root node
                strparentnode = e.Node.Text
                mnuviewlab.Enabled = False
                mnuloadlab.Enabled = False
                mnuresetlabs.Text = "Reset all labs"
                mnubookmarklab.Text = "Bookmark all labs"
                If parentnode_checkforbookmark() = True Then
                    mnubookmarklab.Text = "Clear all bookmarks"
                Else
                    mnubookmarklab.Text = "Bookmark all labs"
                End If
                If parentnode_checkforreset() = True Then
                    mnuresetlabs.Enabled = True
                Else
                    mnuresetlabs.Enabled = False
                End If
                popupmenu.Show(trlabexercise, pnt3)

            ElseIf e.Node.Parent IsNot Nothing Then
                ' For a lab two levels down, such as "Basic show commands", this sets
                ' strparentnode to "Lab Exercises using Cisco switches" and lab_name to "Basic
                ' show commands".
                strparentnode = e.Node.Parent.Text
                lab_name = e.Node.Text
                lab_name = Trim(lab_name)
                ' Stores the clicked node's trimmed text. The section routines use it to tell a
                ' vendor group from a lab and to limit section-wide actions to one vendor group.
                strparentnode1 = lab_name
                mnuviewlab.Enabled = True
                mnuloadlab.Enabled = True
                mnuresetlabs.Enabled = True
                mnubookmarklab.Enabled = True
                ' The same two vendor group captions appear under four different sections.
                ' strparentnode, which holds the section root here, together with strparentnode1
                ' identifies which group was clicked.
                If strparentnode1 = "Lab Exercises using Cisco switches" Then
                    mnuresetlabs.Text = "Reset all labs"
                    mnubookmarklab.Text = "Bookmark all labs"
                    If parentnode_checkforbookmark1() = True Then
                        mnubookmarklab.Text = "Clear all bookmarks"
                    Else
                        mnubookmarklab.Text = "Bookmark all labs"
                    End If
                    If parentnode_checkforreset1() = True Then
                        mnuresetlabs.Enabled = True
                    Else
                        mnuresetlabs.Enabled = False
                    End If

                    popupmenu.Show(trlabexercise, pnt3)
                ElseIf strparentnode1 = "Lab Exercises using Juniper switches" Then
                    mnuresetlabs.Text = "Reset all labs"
                    mnubookmarklab.Text = "Bookmark all labs"
                    If parentnode_checkforbookmark1() = True Then
                        mnubookmarklab.Text = "Clear all bookmarks"
                    Else
                        mnubookmarklab.Text = "Bookmark all labs"
                    End If
                    If parentnode_checkforreset1() = True Then
                        mnuresetlabs.Enabled = True
                    Else
                        mnuresetlabs.Enabled = False
                    End If
                    popupmenu.Show(trlabexercise, pnt3)
                Else
                    ' A lab's state is read from the colour that the colouring routines painted:
                    ' LightGreen means completed and Orange means attempted. A Black node (not
                    ' attempted) leaves Reset disabled. Both branches set the same caption, so
                    ' only Enabled differs between them.
                    If e.Node.ForeColor = Color.LightGreen Or e.Node.ForeColor = Color.Orange Then
                        mnuresetlabs.Enabled = True
                        mnuresetlabs.Text = "Reset the lab to default values"
                    Else
                        mnuresetlabs.Enabled = False
                        mnuresetlabs.Text = "Reset the lab to default values"
                    End If
                    ' check_labisbookmarked reads lab_name, so this call must come after lab_name
                    ' has been assigned above.
                    If check_labisbookmarked() = True Then
                        mnubookmarklab.Text = "Clear bookmark"
                    Else
                        mnubookmarklab.Text = "Bookmark lab"
                    End If

                    popupmenu.Show(trlabexercise, pnt3)
                    trlabexercise.SelectedNode = e.Node
                    trlabexercise.select()
                End If
            End If
        ElseIf e.Button = MouseButtons.Left Then 'added new
            ' Left clicks on root and vendor group nodes do nothing. At this point strparentnode
            ' still holds the clicked node's own text, so a group node matches its caption
            ' directly.
            If e.Node.Parent Is Nothing Then 'root node
            ElseIf strparentnode = "Lab Exercises using Cisco switches" Then
            ElseIf strparentnode = "Lab Exercises using Juniper switches" Then
            ElseIf e.Node.Parent IsNot Nothing Then
                ' The node for gintlabind is recoloured first. After that, strparentnode and
                ' lab_name are set for the lab that was clicked, and both the dialog and
                ' View_LabManual read them.
                proctochange_forecolorof_particularnode()
                strparentnode = e.Node.Parent.Text
                lab_name = e.Node.Text
                lab_name = Trim(lab_name)
                ' The dialog is modal. When it closes, the manual jumps to this lab's destination,
                ' and proctochange_forecolorof_previousnode repaints the node for gintprevlabind,
                ' which mnuloadlab_Click sets when a new lab replaces one that is still open.
                Dim frmfile As New frmviewandloadlab
                frmfile.ShowDialog()
                Me.Cursor = Cursors.Default
                View_LabManual()
                proctochange_forecolorof_previousnode()
            End If
        End If
        ' Every click ends with the form no longer top-most, including clicks that did nothing.
        Me.TopMost = False
    End Sub
    ''' <summary>
    ''' Returns the labind for a lab name. The lab's path extension from load_labs_demo.txt chooses
    ''' the database ("exp" for Cisco, "jcf" for Juniper), and the index is then read from
    ''' Lab_DemoExercises. If the name has no path, or no row matches, the function keeps its
    ''' default return value of 0. For example, a Juniper lab whose path ends in ".jcf" is looked up
    ''' in junos_switchsim.mdb.
    ''' </summary>
    Private Function fetch_labindexfor_labname(ByVal strtmplabname As String) As Integer
        Dim conn As OleDbConnection = Nothing
        Dim tmplabpathextension As String
        tmplabpathextension = functiontoret_labpathextension(strtmplabname)
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        Dim strconnection As String = ""
        If tmplabpathextension <> "" Then
            If tmplabpathextension = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmplabpathextension = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("select labind from Lab_DemoExercises where labname=?", conn)
            ' OleDb binds "?" markers by position, so "@labname" is only a label. If() turns a
            ' Nothing name into "" before it is bound.
            mycommand.Parameters.AddWithValue("@labname", If(strtmplabname, ""))
            sdr1 = mycommand.ExecuteReader
            If sdr1.HasRows = True Then
                sdr1.Read()
                fetch_labindexfor_labname = CInt(sdr1(0))
            End If

            sdr1.Close()
            conn.Close()
        End If
    End Function
    ''' <summary>
    ''' Repaints the node of the lab that was open before the current one (gintprevlabind). The lab
    ''' name comes from fetchlabnameforlabind, so the database it reads is picked by gstrlab_type.
    ''' Second-level nodes are matched directly, and for each one that does not match, its children
    ''' are searched through update_treeviewnodes2.
    ''' </summary>
    Private Sub proctochange_forecolorof_previousnode()
        Dim intlabind As Integer
        Dim pnt As TreeNode
        Dim strgloballabname, strtmplabname As String
        Dim strlabstat, strtmpnodename As String
        strgloballabname = ""
        strtmplabname = ""
        strtmpnodename = ""
        strlabstat = ""
        If gintprevlabind <> 0 Then
            intlabind = gintprevlabind
            ' Only positive indexes are handled; zero means there is no previous lab.
            If intlabind > 0 And intlabind <> 0 Then
                strgloballabname = fetchlabnameforlabind(intlabind)
                strgloballabname = Trim(strgloballabname)

                For Each pnt In trlabexercise.Nodes
                    For Each cnode As TreeNode In pnt.Nodes
                        strtmplabname = cnode.Text
                        strtmplabname = Trim(strtmplabname)
                        If strtmplabname = strgloballabname Then
                            ' check_lab_attempted returns "lc" (completed), "la" (attempted) or
                            ' "lna" (not attempted). Any other result, including Nothing when the
                            ' index is 0, matches none of the branches and leaves the node's look
                            ' unchanged.
                            strlabstat = check_lab_attempted(intlabind, strtmplabname)
                            If strlabstat = "lc" Then
                                cnode.ForeColor = Color.LightGreen
                                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                cnode.ToolTipText = "Lab has been completed"
                            ElseIf strlabstat = "la" Then
                                cnode.ToolTipText = "Lab attempted but not completed"
                                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                cnode.ForeColor = Color.Orange
                            ElseIf strlabstat = "lna" Then
                                cnode.ForeColor = Color.Black
                                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                cnode.ToolTipText = "Lab not attempted"
                            End If
                            ' A bookmark replaces the regular font with bold and overwrites the
                            ' tooltip, while the status colour set above stays. BeginUpdate and
                            ' EndUpdate group the change into a single repaint.
                            If check_lab_bookmarked(intlabind, strtmplabname) = True Then
                                trlabexercise.BeginUpdate()
                                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                cnode.ToolTipText = "Lab bookmarked"
                                trlabexercise.EndUpdate()
                            End If
                            ' Exit For leaves only the loop over this root's children; the loop
                            ' over roots goes on, so a node with the same text under a later root
                            ' is also checked.
                            Exit For
                        Else
                            ' A non-matching node may be a vendor group, so its children are
                            ' searched. For example, if the previous lab is "Define VLANs", it is
                            ' found under "Lab Exercises using Juniper switches" inside
                            ' update_treeviewnodes2.
                            update_treeviewnodes2(cnode, intlabind)
                        End If

                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Version of the repaint for one level lower: it looks at the children of a vendor group node.
    ''' The lab name is fetched again for every child it compares, so each comparison means one more
    ''' database read.
    ''' </summary>
    Private Sub update_treeviewnodes2(ByVal cnode As TreeNode, ByVal intlabind As Integer)
        Dim strtmplabname, strgloballabname, strlabstat As String
        For Each cnode1 As TreeNode In cnode.Nodes   'checking the child node names
            strtmplabname = cnode1.Text
            strtmplabname = Trim(strtmplabname)
            strgloballabname = fetchlabnameforlabind(intlabind)
            strgloballabname = Trim(strgloballabname)
            If strtmplabname = Trim(strgloballabname) Then
                strlabstat = check_lab_attempted(intlabind, strgloballabname)
                If strlabstat = "lc" Then
                    cnode1.ForeColor = Color.LightGreen
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ToolTipText = "Lab has been completed"
                ElseIf strlabstat = "la" Then
                    cnode1.ToolTipText = "Lab attempted but not completed"
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ForeColor = Color.Orange
                ElseIf strlabstat = "lna" Then
                    cnode1.ForeColor = Color.Black
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ToolTipText = "Lab not attempted"
                End If
                If check_lab_bookmarked(intlabind, strgloballabname) = True Then
                    trlabexercise.BeginUpdate()
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    cnode1.ToolTipText = "Lab bookmarked"
                    trlabexercise.EndUpdate()
                End If
                ' The group is expanded so the repainted lab is visible. If that lab is the
                ' selected node, the selection is cleared so the tree draws the new fore colour
                ' instead of selection highlight colours.
                cnode.Expand()
                If cnode1.IsSelected = True Then
                    trlabexercise.SelectedNode = Nothing
                End If
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any lab under the root whose text equals strparentnode, at either depth,
    ''' is completed or attempted. NodeMouseClick uses the result to enable "Reset all labs". Each
    ''' lab checked costs a scan of load_labs_demo.txt and database reads, so the time grows with
    ''' the size of the section.
    ''' </summary>
    Private Function parentnode_checkforreset() As Boolean
        Dim pnt As TreeNode
        Dim strtmpnodename, labname As String
        Dim intlabind As Integer
        Dim strlabstat As String
        strtmpnodename = ""
        labname = ""
        intlabind = 0
        parentnode_checkforreset = False
        For Each pnt In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes
                    labname = cnode.Text
                    labname = Trim(labname)
                    intlabind = fetch_labindexfor_labname(labname)
                    strlabstat = check_lab_attempted(intlabind, labname)
                    ' Exit For leaves the loop over the root's children once one lab with progress
                    ' is found; the result is already True, so stopping early does not change the
                    ' answer.
                    If strlabstat = "lc" Or strlabstat = "la" Then
                        parentnode_checkforreset = True
                        Exit For
                    End If
                    For Each cname As TreeNode In cnode.Nodes
                        labname = cname.Text
                        labname = Trim(labname)
                        intlabind = fetch_labindexfor_labname(labname)
                        strlabstat = check_lab_attempted(intlabind, labname)
                        If strlabstat = "lc" Or strlabstat = "la" Then
                            parentnode_checkforreset = True
                            ' This leaves only the grandchild loop, but the result stays True for
                            ' the rest of the scan.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Same scan as parentnode_checkforreset, but it tests the bookmark flag. NodeMouseClick uses
    ''' the result to decide between "Clear all bookmarks" and "Bookmark all labs" for a root.
    ''' </summary>
    Private Function parentnode_checkforbookmark() As Boolean
        Dim pnt As TreeNode
        Dim strtmpnodename, labname As String
        Dim intlabind As Integer
        strtmpnodename = ""
        labname = ""
        intlabind = 0
        parentnode_checkforbookmark = False
        For Each pnt In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes
                    labname = cnode.Text
                    labname = Trim(labname)
                    intlabind = fetch_labindexfor_labname(labname)
                    If check_lab_bookmarked(intlabind, labname) = True Then
                        parentnode_checkforbookmark = True
                        Exit For
                    End If
                    For Each cname As TreeNode In cnode.Nodes
                        labname = cname.Text
                        labname = Trim(labname)
                        intlabind = fetch_labindexfor_labname(labname)
                        If check_lab_bookmarked(intlabind, labname) = True Then
                            parentnode_checkforbookmark = True
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Scoped form of the reset scan. When strparentnode1 holds a vendor group caption, only the
    ''' child with that text and the labs under it are examined. For example, a right click on "Lab
    ''' Exercises using Juniper switches" under "Basic Exercises" checks only that group's eight
    ''' labs. When strparentnode1 is "", every child and grandchild is examined.
    ''' </summary>
    Private Function parentnode_checkforreset1() As Boolean
        Dim pnt As TreeNode
        Dim strtmpnodename, labname As String
        Dim intlabind As Integer
        Dim strlabstat As String
        strtmpnodename = ""
        labname = ""
        intlabind = 0
        parentnode_checkforreset1 = False
        For Each pnt In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes

                    labname = cnode.Text
                    labname = Trim(labname)
                    ' A non-empty strparentnode1 means a vendor group was right-clicked, so
                    ' children with any other caption are skipped.
                    If strparentnode1 <> "" Then
                        If labname = strparentnode1 Then
                            intlabind = fetch_labindexfor_labname(labname)
                            strlabstat = check_lab_attempted(intlabind, labname)
                            If strlabstat = "lc" Or strlabstat = "la" Then
                                parentnode_checkforreset1 = True
                                Exit For
                            End If
                            For Each cname As TreeNode In cnode.Nodes
                                labname = cname.Text
                                labname = Trim(labname)
                                intlabind = fetch_labindexfor_labname(labname)
                                strlabstat = check_lab_attempted(intlabind, labname)
                                If strlabstat = "lc" Or strlabstat = "la" Then
                                    parentnode_checkforreset1 = True
                                    Exit For
                                End If
                            Next

                        End If
                    Else
                        ' With strparentnode1 empty, every child of the section and all of its
                        ' labs are checked, just as in parentnode_checkforreset.
                        If strparentnode1 = "" Then
                            intlabind = fetch_labindexfor_labname(labname)
                            strlabstat = check_lab_attempted(intlabind, labname)
                            If strlabstat = "lc" Or strlabstat = "la" Then
                                parentnode_checkforreset1 = True
                                Exit For
                            End If
                            For Each cname As TreeNode In cnode.Nodes
                                labname = cname.Text
                                labname = Trim(labname)
                                intlabind = fetch_labindexfor_labname(labname)
                                strlabstat = check_lab_attempted(intlabind, labname)
                                If strlabstat = "lc" Or strlabstat = "la" Then
                                    parentnode_checkforreset1 = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Scoped bookmark scan with the same rules for strparentnode1 as parentnode_checkforreset1; it
    ''' returns True as soon as one lab in scope is bookmarked.
    ''' </summary>
    Private Function parentnode_checkforbookmark1() As Boolean
        Dim pnt As TreeNode
        Dim strtmpnodename, labname As String
        Dim intlabind As Integer
        strtmpnodename = ""
        labname = ""
        intlabind = 0
        parentnode_checkforbookmark1 = False
        For Each pnt In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes
                    labname = cnode.Text
                    labname = Trim(labname)
                    If strparentnode1 <> "" Then
                        If labname = strparentnode1 Then
                            intlabind = fetch_labindexfor_labname(labname)
                            If check_lab_bookmarked(intlabind, labname) = True Then
                                parentnode_checkforbookmark1 = True
                                Exit For
                            End If
                            For Each cname As TreeNode In cnode.Nodes
                                labname = cname.Text
                                labname = Trim(labname)
                                intlabind = fetch_labindexfor_labname(labname)
                                If check_lab_bookmarked(intlabind, labname) = True Then
                                    parentnode_checkforbookmark1 = True
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        If strparentnode1 = "" Then
                            intlabind = fetch_labindexfor_labname(labname)
                            If check_lab_bookmarked(intlabind, labname) = True Then
                                parentnode_checkforbookmark1 = True
                                Exit For
                            End If
                            For Each cname As TreeNode In cnode.Nodes
                                labname = cname.Text
                                labname = Trim(labname)
                                intlabind = fetch_labindexfor_labname(labname)
                                If check_lab_bookmarked(intlabind, labname) = True Then
                                    parentnode_checkforbookmark1 = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Function
#Region "function to check for the lab bookmarked"
    ''' <summary>
    ''' Returns whether the lab in lab_name is bookmarked. The result is False when the lab has no
    ''' index or no path extension, or when its row is missing, because both the Boolean return
    ''' value and strbookmarked start as False.
    ''' </summary>
    Private Function check_labisbookmarked() As Boolean
        Dim tmplabind As Integer
        Dim tmppathextension As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        Dim strbookmarked As Boolean
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        tmplabind = fetch_labindexfor_labname(lab_name)
        tmppathextension = functiontoret_labpathextension(lab_name)
        ' The database is chosen from the lab's own path extension, so this works for both vendors
        ' no matter what gstrlab_type holds.
        If tmplabind <> 0 And tmppathextension <> "" Then
            If tmppathextension = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmppathextension = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("select * from Lab_DemoExercises where labind=" & tmplabind, conn)
            sdr1 = mycommand.ExecuteReader
            If sdr1.HasRows = True Then
                sdr1.Read()
                ' The flag is read by column position from select *, so the bookmark must stay the
                ' ninth column (index 8) of Lab_DemoExercises; adding or reordering columns would
                ' change which field is read.
                strbookmarked = CBool(sdr1(8))
            End If

            sdr1.Close()
            conn.Close()

            If strbookmarked = True Then
                check_labisbookmarked = True
            Else
                check_labisbookmarked = False
            End If
        End If
    End Function
#End Region
#End Region
#Region "procedure to change the forecolor of the particular node"
    ''' <summary>
    ''' Repaints the node for gintlabind, the lab that is currently loaded, looking at second-level
    ''' nodes directly and at their children through update_treeviewnodes1. It then re-selects and
    ''' expands the root named by strparentnode. Form activation and the left-click handler both
    ''' call it.
    ''' </summary>
    Private Sub proctochange_forecolorof_particularnode()
        Dim intlabind As Integer
        Dim pnt As TreeNode
        Dim strtmpnodename, strgloballabname, strtmplabname As String
        Dim strlabstat As String
        strlabstat = ""
        strgloballabname = ""
        strtmplabname = ""
        strtmpnodename = ""

        ' As an If condition, an Integer counts as True for any non-zero value, so the repaint is
        ' skipped only when no lab is loaded.
        If gintlabind Then
            'To set the forecolor for the lab being viewed in labs-sim-demo.txt file
            For Each pnt In trlabexercise.Nodes
                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes
                    strtmplabname = cnode.Text
                    strtmplabname = Trim(strtmplabname)
                    ' The name is fetched again on every pass, which opens the database each time;
                    ' every call returns the same text for the same gintlabind.
                    strgloballabname = fetchlabnameforlabind(gintlabind)
                    strgloballabname = Trim(strgloballabname)
                    If strtmplabname = Trim(strgloballabname) Then

                        strlabstat = check_lab_attempted(gintlabind, strgloballabname)
                        If strlabstat = "lc" Then
                            cnode.ForeColor = Color.LightGreen
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            cnode.ToolTipText = "Lab has been completed"
                        ElseIf strlabstat = "la" Then
                            cnode.ToolTipText = "Lab attempted but not completed"
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            cnode.ForeColor = Color.Orange
                        ElseIf strlabstat = "lna" Then
                            cnode.ForeColor = Color.Black
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            cnode.ToolTipText = "Lab not attempted"
                        End If
                        If check_lab_bookmarked(gintlabind, strgloballabname) = True Then
                            trlabexercise.BeginUpdate()
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                            cnode.ToolTipText = "Lab bookmarked"
                            trlabexercise.EndUpdate()
                        End If

                        cnode.Expand()
                        If cnode.IsSelected = True Then
                            trlabexercise.SelectedNode = Nothing
                        End If
                        Exit For
                    Else
                        update_treeviewnodes1(cnode)
                    End If
                Next
            Next
        End If

        ' Selects and expands the root whose text equals strparentnode. For each root passed
        ' before the match, the node selected at that moment is collapsed. If strparentnode names
        ' no root, such as a vendor group caption, the loop ends without changing the selection.
        Dim tmproot1 As New TreeNode
        For Each tmproot1 In trlabexercise.Nodes
            If Trim(tmproot1.Text) = Trim(strparentnode) Then
                trlabexercise.SelectedNode = tmproot1
                trlabexercise.SelectedNode.Expand()
                Exit For
            Else
                If trlabexercise.SelectedNode IsNot Nothing Then
                    trlabexercise.SelectedNode.Collapse()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Grandchild version of the repaint in proctochange_forecolorof_particularnode, driven by
    ''' gintlabind instead of an argument; it stops at the first lab whose text matches.
    ''' </summary>
    Private Sub update_treeviewnodes1(ByVal cnode As TreeNode)
        Dim strtmplabname, strgloballabname, strlabstat As String
        For Each cnode1 As TreeNode In cnode.Nodes   'checking the child node names
            strtmplabname = cnode1.Text
            strtmplabname = Trim(strtmplabname)
            strgloballabname = fetchlabnameforlabind(gintlabind)
            strgloballabname = Trim(strgloballabname)
            If strtmplabname = Trim(strgloballabname) Then

                strlabstat = check_lab_attempted(gintlabind, strgloballabname)
                If strlabstat = "lc" Then
                    cnode1.ForeColor = Color.LightGreen
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ToolTipText = "Lab has been completed"
                ElseIf strlabstat = "la" Then
                    cnode1.ToolTipText = "Lab attempted but not completed"
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ForeColor = Color.Orange
                ElseIf strlabstat = "lna" Then
                    cnode1.ForeColor = Color.Black
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    cnode1.ToolTipText = "Lab not attempted"
                End If
                If check_lab_bookmarked(gintlabind, strgloballabname) = True Then
                    trlabexercise.BeginUpdate()
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    cnode1.ToolTipText = "Lab bookmarked"
                    trlabexercise.EndUpdate()
                End If

                cnode.Expand()
                If cnode1.IsSelected = True Then
                    trlabexercise.SelectedNode = Nothing
                End If
                Exit For
            End If
        Next
    End Sub
#End Region
#Region "shared procedure used by modswitchsimulator to update the treeview node"
    ''' <summary>
    ''' Returns the lab name stored for an index. The database is picked from gstrlab_type ("cisco"
    ''' or "juniper") instead of from a path extension, so it gives a result only after
    ''' mnuloadlab_Click has set gstrlab_type. If gstrlab_type is empty or no row matches, it
    ''' returns "".
    ''' </summary>
    Private Function fetchlabnameforlabind(ByVal intlabind As Integer) As String
        Dim mycommand As OleDbCommand
        Dim odr_switchsims As OleDbDataReader
        Dim strtmplabname As String
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        strtmplabname = ""
        If gstrlab_type <> "" Then
            If gstrlab_type = "cisco" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf gstrlab_type = "juniper" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' The index is written into the SQL text as a number, so it is compared with labind
            ' exactly.
            mycommand = New OleDbCommand("select labname from Lab_DemoExercises where labind=" & intlabind, conn)
            odr_switchsims = mycommand.ExecuteReader
            If odr_switchsims.HasRows = True Then
                odr_switchsims.Read()
                strtmplabname = CStr(odr_switchsims(0))
            End If
            odr_switchsims.Close()
            conn.Close()
        End If
        fetchlabnameforlabind = strtmplabname
    End Function
#End Region
#Region "function to check labsuccess and labcompleted fields values in lab_exercises table"
    ''' <summary>
    ''' Turns two flags read by position (columns 4 and 5 of select *) into a status code. Both True
    ''' gives "lc", success only gives "la", and both False gives "lna". A missing row leaves both
    ''' flags False, which gives "lna". When the index is 0, or when success is False but completed
    ''' is True, no code is assigned and the function returns Nothing.
    ''' </summary>
    Private Function check_lab_attempted(ByVal intlabind As Integer, ByVal strtmplabname As String) As String
        Dim strlabstat As String
        Dim tmplabpathextension As String
        Dim mycommand As OleDbCommand
        Dim odr_switchsims As OleDbDataReader
        Dim labsuccess, labcompleted As Boolean
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        tmplabpathextension = functiontoret_labpathextension(strtmplabname)
        ' A zero index skips the database read, so vendor group nodes and names with no path get
        ' no status and keep their current colour.
        If intlabind Then
            If tmplabpathextension = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmplabpathextension = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, conn)
            odr_switchsims = mycommand.ExecuteReader
            If odr_switchsims.HasRows = True Then
                odr_switchsims.Read()
                labsuccess = CBool(odr_switchsims(4))
                labcompleted = CBool(odr_switchsims(5))
            End If
            odr_switchsims.Close()
            conn.Close()
            ' For example, a row whose column 4 is True and column 5 is False gives "la", which
            ' the callers paint Orange with the tooltip "Lab attempted but not completed".
            If labsuccess = True And labcompleted = True Then
                strlabstat = "lc"
            ElseIf labsuccess = True And labcompleted = False Then
                strlabstat = "la"
            ElseIf labsuccess = False And labcompleted = False Then
                strlabstat = "lna"
            End If
        End If
        check_lab_attempted = strlabstat
    End Function
#End Region
#Region "function to check lab bookmarked status"
    ''' <summary>
    ''' Same bookmark lookup as check_labisbookmarked, but it takes the index and name as arguments
    ''' instead of reading lab_name, so the colouring loops can call it for any node. It returns
    ''' False for index 0 or a name without an extension.
    ''' </summary>
    Private Function check_lab_bookmarked(ByVal intlabind As Integer, ByVal strtmplabname As String) As Boolean
        Dim tmplabind As Integer
        Dim tmppathextension As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        Dim strbookmarked As Boolean
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        tmplabind = intlabind
        tmppathextension = functiontoret_labpathextension(strtmplabname)
        If tmplabind <> 0 And tmppathextension <> "" Then
            If tmppathextension = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmppathextension = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("select * from Lab_DemoExercises where labind=" & tmplabind, conn)
            sdr1 = mycommand.ExecuteReader
            If sdr1.HasRows = True Then
                sdr1.Read()
                strbookmarked = CBool(sdr1(8))
            End If

            sdr1.Close()
            conn.Close()

            If strbookmarked = True Then
                check_lab_bookmarked = True
            Else
                check_lab_bookmarked = False
            End If
        End If
    End Function
#End Region
#Region "procedure to change the treeview node color"
    ''' <summary>
    ''' Repaints every lab in the tree from the databases, then restores a sensible selection. It
    ''' colours second-level nodes itself and hands their children to update_treeviewnodes. Load,
    ''' the reset commands and clearing all bookmarks call it after changing the database.
    ''' </summary>
    Private Sub procto_changeforecolor_oftreenode()
        Dim strlabstat, tmplabname As String
        Dim tmproot As TreeNodeCollection = trlabexercise.Nodes
        Dim intlabind As Integer
        strlabstat = ""
        For Each rnode As TreeNode In tmproot
            For Each ctnode As TreeNode In rnode.Nodes
                strsubnode = ctnode.Text
                strsubnode = Trim(strsubnode)
                ' The colouring is done through SelectedNode, so the selection moves to each node
                ' in turn. The code after CollapseAll sets the selection again.
                trlabexercise.SelectedNode = ctnode
                trlabexercise.ShowNodeToolTips = True
                intlabind = fetch_labindexfor_labname(strsubnode)
                strlabstat = check_lab_attempted(intlabind, strsubnode)
                If strlabstat = "lc" Then
                    trlabexercise.SelectedNode.ForeColor = Color.LightGreen
                    trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ToolTipText = "Lab has been completed"
                ElseIf strlabstat = "la" Then
                    trlabexercise.SelectedNode.ToolTipText = "Lab attempted but not completed"
                    trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ForeColor = Color.Orange
                ElseIf strlabstat = "lna" Then
                    trlabexercise.SelectedNode.ForeColor = Color.Black
                    trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ToolTipText = "Lab not attempted"
                End If
                If check_lab_bookmarked(intlabind, strsubnode) = True Then
                    trlabexercise.BeginUpdate()
                    trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.SelectedNode.ToolTipText = "Lab bookmarked"
                    trlabexercise.EndUpdate()
                End If
                ' Labs under a vendor group are one level deeper, so each child node is painted
                ' separately by update_treeviewnodes.
                For Each cctnode As TreeNode In ctnode.Nodes 'added new
                    update_treeviewnodes(cctnode)
                Next
            Next
        Next
        ' Everything is collapsed first so that only the section being worked on is expanded again
        ' below.
        trlabexercise.CollapseAll()

        Dim tmproot1 As New TreeNode
        For Each tmproot1 In trlabexercise.Nodes
            If Trim(tmproot1.Text) = Trim(strparentnode) Then
                trlabexercise.SelectedNode = tmproot1
                trlabexercise.SelectedNode.Expand()
                Exit For
            Else
                ' A root that does not match is collapsed through SelectedNode, which at that
                ' point is whichever node was selected last. Then that root's direct children are
                ' compared with lab_name.
                trlabexercise.SelectedNode.Collapse()

                For Each ctnode As TreeNode In tmproot1.Nodes
                    strsubnode = ctnode.Text
                    strsubnode = Trim(strsubnode)
                    ' The first direct child whose trimmed text equals lab_name is selected and
                    ' expanded, and the search of that root stops there.
                    If strsubnode = lab_name Then
                        trlabexercise.SelectedNode = ctnode
                        trlabexercise.SelectedNode.Expand()
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints one lab node: it selects the node, looks up its index and status, sets the colour,
    ''' font and tooltip, and then applies bold when the lab is bookmarked.
    ''' </summary>
    Private Sub update_treeviewnodes(ByVal tn2 As TreeNode)
        Dim strlabstat, tmplabname As String
        Dim intlabind As Integer
        strlabstat = ""
        tmplabname = ""
        tmplabname = tn2.Text  'added new
        tmplabname = Trim(tmplabname)
        trlabexercise.SelectedNode = tn2
        trlabexercise.ShowNodeToolTips = True
        intlabind = fetch_labindexfor_labname(tmplabname)
        strlabstat = check_lab_attempted(intlabind, tmplabname)
        If strlabstat = "lc" Then
            trlabexercise.SelectedNode.ForeColor = Color.LightGreen
            trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            trlabexercise.SelectedNode.ToolTipText = "Lab has been completed"
        ElseIf strlabstat = "la" Then
            trlabexercise.SelectedNode.ToolTipText = "Lab attempted but not completed"
            trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            trlabexercise.SelectedNode.ForeColor = Color.Orange
        ElseIf strlabstat = "lna" Then
            trlabexercise.SelectedNode.ForeColor = Color.Black
            trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            trlabexercise.SelectedNode.ToolTipText = "Lab not attempted"
        End If
        If check_lab_bookmarked(intlabind, tmplabname) = True Then
            trlabexercise.BeginUpdate()
            trlabexercise.SelectedNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            trlabexercise.SelectedNode.ToolTipText = "Lab bookmarked"
            trlabexercise.EndUpdate()
        End If
    End Sub
#End Region
#Region "function to return the path extension of the lab"
    ''' <summary>
    ''' Finds a lab's path extension in load_labs_demo.txt. Lines have the form "key = value". When
    ''' a "labname" line matches, the line right after it, whatever its key, supplies the path, and
    ''' the text after the first dot is returned. For example, the pair "labname = Setting the Host
    ''' name" and a next line ending "x.jcf" returns "jcf". If the name is not found, the result is
    ''' "".
    ''' </summary>
    Private Function functiontoret_labpathextension(ByVal strtmplabname As String) As String
        Dim tmplabpath As String
        Dim temp As String
        Dim labpath(), cols() As String
        functiontoret_labpathextension = ""
        tmplabpath = ""
        Dim filenumber As Integer
        filenumber = FreeFile()
        FileOpen(filenumber, App_path() & "\load_labs_demo.txt", OpenMode.Input)
        Do Until EOF(filenumber)
            temp = LineInput(filenumber)
            ' A blank line ends the search: the user sees a message, the file is closed and "" is
            ' returned, so any lab listed after a blank line can never be found.
            If Trim(temp) = "" Then
                MsgBox("This version doesn't support this lab", MsgBoxStyle.Information)
                FileClose(filenumber)
                Exit Function
            End If
            cols = Split(temp, "=")
            cols(0) = Trim(cols(0))
            cols(1) = Trim(cols(1))
            If cols(0) = "labname" Then
                If cols(1) = strtmplabname Then
                    temp = LineInput(filenumber)
                    cols = Split(temp, "=")
                    tmplabpath = Trim(cols(1))
                    Exit Do
                End If
            End If
        Loop
        FileClose(filenumber)
        FileClose(filenumber)
        ' For a path such as "a.b.c", only "b" is returned, because Split on "." takes the second
        ' piece.
        If tmplabpath <> "" Then
            labpath = Split(tmplabpath, ".")
            functiontoret_labpathextension = labpath(1)
        End If
    End Function
#End Region
#Region "procedure to add the lab exercises name to tree view control"
    ''' <summary>
    ''' Roots appear in the order of these calls. Their captions are the values that strparentnode
    ''' is compared with in the section handlers, so renaming a root here changes which section
    ''' those handlers find.
    ''' </summary>
    Private Sub proctoadd_labnametotreeviewcontrol()
        add_ciscoioslab()
        add_cjbasiclabs()
        add_cjvlanlabs()
        add_cjstplabs()
        add_cjpvstplabs()
        add_junospoelabs()
    End Sub
#End Region
#Region "procedure to display lab manual"
    ''' <summary>
    ''' Creates the viewer control, docks it into Panel2 and forces its window to be created before
    ''' LoadFile, because the hosted control can only load a document once its window exists. Only
    ''' COM errors are caught; any other exception reaches the caller.
    ''' </summary>
    Private Sub procto_disp_labmanual()
        Try
            'Declares a new instance for adobe reader
            adobereader = New AxAcroPDFLib.AxAcroPDF()
            Panel2.Controls.Add(adobereader)
            adobereader.Visible = True
            adobereader.Dock = DockStyle.Fill
            adobereader.CreateControl() 'create child window

            ' This reads the PDF that decrypt_pdffile wrote to the same app_path1 location during
            ' load.
            adobereader.LoadFile(app_path1() & "\" & "Switching-Manual-Demo.pdf")
            adobereader.gotoFirstPage()
            adobereader.Refresh()

        Catch ex As COMException
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
#Region "procedures to add the labs of each section to the tree view"
    ''' <summary>
    ''' Single-level section: labs sit directly under the root, with no vendor group node, so the
    ''' colouring loops paint them as second-level nodes.
    ''' </summary>
    Private Sub add_ciscoioslab()
        Dim iosroot As TreeNode = New TreeNode("Switch IOS(Cisco) Fundamental Exercises")
        trlabexercise.Nodes.Add(iosroot)
        iosroot.Nodes.Add("Introduction to Switch")
        iosroot.Nodes.Add("Banner MOTD : Setting Message of the Day")
        ' The Add(key, text) overload gives this node a key as well. Every lookup in this form
        ' compares Text, so the key has no effect on how the lab is matched.
        iosroot.Nodes.Add("ios3", "Setting Host Name")
        iosroot.Nodes.Add("Switch 2960S Console Password Assignment")
        iosroot.Nodes.Add("Switch 2960S VTY Password Assignment")
        iosroot.Nodes.Add("Switch 2960S - Setting Privileged Password")
        iosroot.Nodes.Add("Enable Fast Ethernet Interface on a 2960S Switch")
        iosroot.Nodes.Add("Copy Running Configuration to Startup Configuration")
        iosroot.Nodes.Add("Setting Port Speed and Mode on a Switch")
        iosroot.Nodes.Add("Initial Switch Configuration")
        iosroot.Nodes.Add("Configuring Port-Security on a Switchport")
        iosroot.Nodes.Add("Configuring Port-Security violation mode on a port")
        iosroot.Nodes.Add("Catalyst 2960S Switch Configuration")
    End Sub

    ''' <summary>
    ''' Two-level section: the root holds a Cisco group and a Juniper group, and the labs sit under
    ''' those. The group captions must match the strings that NodeMouseClick tests for so that the
    ''' group-scoped menus work.
    ''' </summary>
    Private Sub add_cjbasiclabs()
        Dim labnodes(2) As TreeNode
        labnodes(0) = New TreeNode("Basic Exercises")
        labnodes(1) = New TreeNode("Lab Exercises using Cisco switches")
        labnodes(2) = New TreeNode("Lab Exercises using Juniper switches")
        labnodes(0).Nodes.Add(labnodes(1))
        labnodes(0).Nodes.Add(labnodes(2))
        labnodes(1).Nodes.Add("Entering User EXEC prompt on a Switch, and exit")
        labnodes(1).Nodes.Add("Introduction to Basic User Interface")
        labnodes(1).Nodes.Add("Basic show commands")
        labnodes(2).Nodes.Add("Entering configuration mode on a switch and exit")
        labnodes(2).Nodes.Add("Setting the Host name")
        labnodes(2).Nodes.Add("Set interface description")
        labnodes(2).Nodes.Add("Shutdown an interface")
        labnodes(2).Nodes.Add("Basic CLI commands")
        labnodes(2).Nodes.Add("Configure bandwidth on an interface")
        labnodes(2).Nodes.Add("Configuring ether-options on the gigabit ethernet switch interface")
        labnodes(2).Nodes.Add("Configuring the management IP address on EX series switch")
        trlabexercise.Nodes.Add(labnodes(0))
    End Sub

    ''' <summary>
    ''' Two-level VLAN section. Three Cisco entries use the key overload, and their display text
    ''' ("VLANs", "VTP", "VLANs and Trunking") is what the lab lookups match against.
    ''' </summary>
    Private Sub add_cjvlanlabs()
        Dim labnodes(2) As TreeNode
        labnodes(0) = New TreeNode("Exercises on Switch Configuration and VLAN")
        labnodes(1) = New TreeNode("Lab Exercises using Cisco switches")
        labnodes(2) = New TreeNode("Lab Exercises using Juniper switches")
        labnodes(0).Nodes.Add(labnodes(1))
        labnodes(0).Nodes.Add(labnodes(2))
        labnodes(1).Nodes.Add("Basic Switch IP Configuration")
        labnodes(1).Nodes.Add("Configuring 2960S Switch vlan")
        labnodes(1).Nodes.Add("Troubleshooting 2960S Switch")
        labnodes(1).Nodes.Add("2950 Trunking Configuration")
        labnodes(1).Nodes.Add("Creating and Deleting 2960S VLANs")
        labnodes(1).Nodes.Add("Configuring VTP on 2960S Switch")
        labnodes(1).Nodes.Add("Configuring VTP with a VTP Client")
        labnodes(1).Nodes.Add("Troubleshooting lab with non matching domains")
        labnodes(1).Nodes.Add("Troubleshooting lab with trunk functionality")
        labnodes(1).Nodes.Add("cexvlan10", "VLANs")
        labnodes(1).Nodes.Add("cexvlan11", "VTP")
        labnodes(1).Nodes.Add("cexvlan12", "VLANs and Trunking")
        labnodes(1).Nodes.Add("Routing between VLANs")
        labnodes(1).Nodes.Add("Connectivity Testing with Ping and Traceroute")
        labnodes(2).Nodes.Add("Define VLANs")
        labnodes(2).Nodes.Add("Configure a port for membership in that VLAN")
        labnodes(2).Nodes.Add("Configuring an interface as a trunk port")
        labnodes(2).Nodes.Add("Configuring VLANs on EX series switch")
        labnodes(2).Nodes.Add("Configuring Routed VLAN interface (Inter-VLAN routing) on a switch")
        trlabexercise.Nodes.Add(labnodes(0))
    End Sub

    ''' <summary>
    ''' Two-level spanning tree section, built the same way as the other vendor-grouped sections.
    ''' </summary>
    Private Sub add_cjstplabs()
        Dim labnodes(2) As TreeNode
        labnodes(0) = New TreeNode("Exercises on Spanning Tree Protocol")
        labnodes(1) = New TreeNode("Lab Exercises using Cisco switches")
        labnodes(2) = New TreeNode("Lab Exercises using Juniper switches")
        labnodes(0).Nodes.Add(labnodes(1))
        labnodes(0).Nodes.Add(labnodes(2))
        labnodes(1).Nodes.Add("Enabling STP")
        labnodes(1).Nodes.Add("Configuring Root Switch")
        labnodes(1).Nodes.Add("Configuring Port-Priority")
        labnodes(1).Nodes.Add("Configuring switch priority of a VLAN")
        labnodes(1).Nodes.Add("Configuring STP Timers")
        labnodes(1).Nodes.Add("Verifying STP")
        labnodes(2).Nodes.Add("Configuring STP Timers on switch")
        labnodes(2).Nodes.Add("Setting bridge priority on switch")
        labnodes(2).Nodes.Add("Configuring Port-Priority on switch")
        labnodes(2).Nodes.Add("Verifying STP on switches")
        trlabexercise.Nodes.Add(labnodes(0))
    End Sub

    ''' <summary>
    ''' Two-level PVST and VSTP section, built the same way as the other vendor-grouped sections.
    ''' </summary>
    Private Sub add_cjpvstplabs()
        Dim labnodes(2) As TreeNode
        labnodes(0) = New TreeNode("Exercises on Per-VLAN Spanning Tree Protocol and VSTP")
        labnodes(1) = New TreeNode("Lab Exercises using Cisco switches")
        labnodes(2) = New TreeNode("Lab Exercises using Juniper switches")
        labnodes(0).Nodes.Add(labnodes(1))
        labnodes(0).Nodes.Add(labnodes(2))
        labnodes(1).Nodes.Add("Enabling and disabling Uplinkfast feature on a switch")
        labnodes(1).Nodes.Add("Enabling and disabling Backbonefast feature on a switch")
        labnodes(1).Nodes.Add("Enabling and disabling Portfast feature on a switch")
        labnodes(1).Nodes.Add("Enabling PVST+ on a switch")
        labnodes(1).Nodes.Add("Implementing Per-VLAN Spanning tree on a switch network")
        labnodes(2).Nodes.Add("Enabling VSTP in all VLANs")
        labnodes(2).Nodes.Add("Enabling VSTP on a VLAN using a single VLAN-ID/VLAN-Name")
        trlabexercise.Nodes.Add(labnodes(0))
    End Sub

    ''' <summary>
    ''' Single-level section like the IOS one: the PoE labs are added directly to the root, and only
    ''' the first element of the array is used.
    ''' </summary>
    Private Sub add_junospoelabs()
        Dim labnodes(2) As TreeNode
        labnodes(0) = New TreeNode("Lab exercises on POE using Juniper switches")
        labnodes(0).Nodes.Add("Configuring guard-band and maximum power on PoE enabled interface")
        labnodes(0).Nodes.Add("Configuring power management on PoE enabled interface")
        labnodes(0).Nodes.Add("Disabling a PoE interface")
        labnodes(0).Nodes.Add("Setting power priority on all PoE enabled interfaces")
        trlabexercise.Nodes.Add(labnodes(0))
    End Sub
#End Region
#Region "exit click event handler"
    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click
        ' Closing runs frmlabs_FormClosing, which saves the window placement and, for a user
        ' close, removes the working folder and clears the globals.
        Me.Close()
    End Sub
#End Region
#Region "procedure to view lab manual"
    ''' <summary>
    ''' Moves the manual to the section for lab_name. It scans labs-sim-demo.txt for "labname =
    ''' &lt;lab_name&gt;" and takes the first "labpath" line after that match. It splits that value
    ''' on spaces, drops the first character of the second word, and passes the rest to
    ''' setNamedDest. For example, "labpath = file #sec5" gives the destination "sec5".
    ''' </summary>
    Private Sub View_LabManual()
        Dim tmppath1 As String = ""
        Dim strtempfilename As String = "labs-sim-demo.txt"
        Dim strtmpread As String = ""
        Dim strsearch(), strtmpsearch() As String
        Dim strlabfound As Boolean = False
        Dim strstoredlabname As String = ""
        Dim tmplabpath As String = ""
        Dim strtmplabpath As String = ""
        Dim labmanualindex As String = ""
        tmppath1 = App_path() & "\" & strtempfilename
        Dim PosOfData As Integer = 0  'Integer variable to store the position of data in the file
        ' If the file is missing or the lab is not listed, labmanualindex stays "" and
        ' setNamedDest is still called with that empty name.
        If System.IO.File.Exists(tmppath1) Then 'check whether the file exists
            'We need a filestream object to open the file
            Dim fs As New IO.FileStream(tmppath1, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sr As New IO.StreamReader(fs)
            Do While sr.Peek <> -1 'Start reading the file
                strtmpread = sr.ReadLine() 'Reads from current line till end of the line.
                strtmpread = Trim(strtmpread)
                strsearch = Split(strtmpread, "=")
                strsearch(0) = Trim(strsearch(0))
                If strsearch(0) = "labname" Then
                    strstoredlabname = Trim(strsearch(1))
                    If strstoredlabname = lab_name Then
                        ' Once set, strlabfound is never cleared, so the first labpath line after
                        ' the matching labname line is the one that gets used.
                        strlabfound = True
                    Else
                        'do nothing
                    End If
                Else
                    If strsearch(0) = "labpath" Then
                        If strlabfound Then
                            tmplabpath = Trim(strsearch(1))
                            strtmpsearch = Split(tmplabpath, " ")
                            strtmplabpath = Trim(strtmpsearch(1))
                            labmanualindex = Mid(strtmplabpath, 2)
                            Exit Do
                        End If
                    Else
                        'do nothing
                    End If
                End If
            Loop
            sr.Close()
        End If

        adobereader.setNamedDest(labmanualindex)
    End Sub
#End Region
#Region "procedure to reset all the labs in that section"
    ''' <summary>
    ''' Resets every lab in both databases after the user confirms. It deletes the saved
    ''' configuration files, clears the flags, zeroes the global progress values and repaints the
    ''' whole tree. Answering No only drops TopMost.
    ''' </summary>
    Private Sub mnuresetalllabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuresetalllabs.Click
        If MsgBox("Do you want to reset all the labs?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Me.TopMost = False
        Else
            proctodelete_cisco_configfiles()
            proctodelete_juniper_configfiles()
            gintlabcomplete = 0
            gintlabind = 0
            gblnlabsuccess = False
            procto_changeforecolor_oftreenode()

            Me.TopMost = False
        End If
    End Sub


    ''' <summary>
    ''' For every Cisco lab row, it deletes the configuration file named in column 7 from user_conf
    ''' and a .txt file with the same base name. Then it clears the progress flags in three tables.
    ''' A NULL name becomes "NA". For example, "lab3.cfg" deletes user_conf\lab3.cfg and
    ''' user_conf\lab3.txt.
    ''' </summary>
    Private Sub proctodelete_cisco_configfiles()
        Dim strfilename, strsearch(), strtmpfilename As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        Dim conn As OleDbConnection = Nothing
        Try
            conn = New OleDbConnection("provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>")
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr1 = mycommand.ExecuteReader
        While sdr1.Read()
            strtmpfilename = IIf(IsDBNull(sdr1(7)), "NA", sdr1(7))
            strfilename = App_path() & "\user_conf\" & strtmpfilename
            If System.IO.File.Exists(strfilename) Then
                System.IO.File.Delete(strfilename)
            End If
            strsearch = Split(strtmpfilename, ".")
            ' A name without a dot, such as "NA", splits into one piece, so no .txt file is looked
            ' for.
            If UBound(strsearch) > 0 Then
                strtmpfilename = strsearch(0)
                strtmpfilename = strtmpfilename & ".txt"
                strfilename = App_path() & "\user_conf\" & strtmpfilename
                If System.IO.File.Exists(strfilename) Then
                    System.IO.File.Delete(strfilename)
                End If
            End If
        End While
        sdr1.Close()
        ' These UPDATE statements have no WHERE clause, so they clear every row of each table, not
        ' only the rows that had files.
        mycommand = New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_conf_filename='NA'", conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update Lab_DemoAnswers set labsuccess=no ", conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update LabDemoConsole_Answers set userans=no", conn)
        mycommand.ExecuteNonQuery()
        conn.Close()
    End Sub
    ''' <summary>
    ''' Juniper version of the full reset. For each row it deletes the named configuration file and
    ''' its .tbl and .txt files with the same base name. For example, "cfg1.conf" deletes cfg1.conf,
    ''' cfg1.tbl and cfg1.txt from user_conf. Then it clears the same three tables.
    ''' </summary>
    Private Sub proctodelete_juniper_configfiles()
        Dim strfilename, strsearch(), strtmpfilename, strtmptxtfilename, strjunosfilename As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        strtmpfilename = ""
        strtmptxtfilename = ""
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr1 = mycommand.ExecuteReader
        While sdr1.Read()
            strjunosfilename = IIf(IsDBNull(sdr1(7)), "NA", sdr1(7))
            ' The .tbl and .txt paths are worked out only for a real file name; "" and "NA" skip
            ' this step.
            If strjunosfilename <> "" And strjunosfilename <> "NA" Then
                strsearch = Split(strjunosfilename, ".")
                strtmpfilename = strsearch(0)
                strtmptxtfilename = strsearch(0)
                strtmpfilename = App_path() & "\user_conf\" & strtmpfilename & ".tbl"
                strtmptxtfilename = App_path() & "\user_conf\" & strtmptxtfilename & ".txt"
            End If
            strfilename = App_path() & "\user_conf\" & strjunosfilename
            If System.IO.File.Exists(strfilename) Then
                System.IO.File.Delete(strfilename)
            End If
            If System.IO.File.Exists(strtmpfilename) Then
                System.IO.File.Delete(strtmpfilename)
            End If
            If System.IO.File.Exists(strtmptxtfilename) Then
                System.IO.File.Delete(strtmptxtfilename)
            End If
        End While
        sdr1.Close()
        mycommand = New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_conf_filename='NA'", conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update Lab_DemoAnswers set labsuccess=no ", conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update LabDemoConsole_Answers set userans=no", conn)
        mycommand.ExecuteNonQuery()
        conn.Close()
    End Sub
#End Region
#Region "procedure to clear all the bookmarks"
    ''' <summary>
    ''' Clears the bookmark flag on every row in both databases, one database after the other on its
    ''' own connection, and then repaints the tree so that bold fonts disappear.
    ''' </summary>
    Private Sub mnuclearallbookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuclearallbookmarks.Click
        Dim mycommand As OleDbCommand
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        strconnection = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no", conn)
        mycommand.ExecuteNonQuery()
        conn.Close()

        strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no", conn)
        mycommand.ExecuteNonQuery()
        conn.Close()
        procto_changeforecolor_oftreenode()
        Me.TopMost = False
    End Sub
#End Region
#Region "To view the bookmarked labs"
    ''' <summary>
    ''' Collapses the tree, then expands each root that has a bookmarked direct lab and each vendor
    ''' group that holds a bookmarked lab. Inside a group, the scan stops at the first bookmarked
    ''' lab. Before that point, every lab that is not bookmarked collapses the group again, so a
    ''' group ends up expanded only if one of its labs is bookmarked.
    ''' </summary>
    Private Sub mnuviewbookmarkedlabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuviewbookmarkedlabs.Click
        Dim tmproot As TreeNodeCollection = trlabexercise.Nodes
        Dim intlabind As Integer
        trlabexercise.CollapseAll()
        For Each rnode As TreeNode In tmproot
            For Each ctnode As TreeNode In rnode.Nodes
                strsubnode = ctnode.Text
                strsubnode = Trim(strsubnode)
                intlabind = fetch_labindexfor_labname(strsubnode)
                If check_lab_bookmarked(intlabind, strsubnode) = True Then
                    If intlabind Then
                        ' The Regular font is built from the tree's own font and applied to the
                        ' root or group node being expanded, not to the bookmarked lab.
                        rnode.NodeFont = New System.Drawing.Font(trlabexercise.Font, FontStyle.Regular)
                        rnode.Expand()
                    End If
                Else
                    'do nothing
                End If
                For Each cctnode As TreeNode In ctnode.Nodes 'added new
                    strsubnode = cctnode.Text
                    strsubnode = Trim(strsubnode)
                    trlabexercise.SelectedNode = cctnode
                    trlabexercise.ShowNodeToolTips = True
                    intlabind = fetch_labindexfor_labname(strsubnode)
                    If check_lab_bookmarked(intlabind, strsubnode) = True Then
                        If intlabind Then
                            ctnode.NodeFont = New System.Drawing.Font(trlabexercise.Font, FontStyle.Regular)
                            ctnode.Expand()
                        End If
                        Exit For
                    Else
                        If intlabind Then ctnode.Collapse()
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks the roots and expands the first child drawn in bold; if none is bold, it does the same
    ''' check on each child's own children, collapsing the nodes that are not bold. It reads
    ''' NodeFont.Style, so it relies on NodeFont having been assigned to every node it visits.
    ''' </summary>
    Private Sub exapnd_treenodes_forviewbookmarks(ByVal TV As TreeView)
        Dim tmproot As TreeNodeCollection = trlabexercise.Nodes
        For Each rnode As TreeNode In tmproot
            For Each ctnode As TreeNode In rnode.Nodes
                trlabexercise.SelectedNode = ctnode
                If trlabexercise.SelectedNode.NodeFont.Style = FontStyle.Bold Then
                    trlabexercise.SelectedNode.Expand()
              
                    Exit For
                Else
                    trlabexercise.SelectedNode.Collapse()

                    For Each cctnode As TreeNode In ctnode.Nodes  'added new
                        trlabexercise.SelectedNode = cctnode
                        If trlabexercise.SelectedNode.NodeFont.Style = FontStyle.Bold Then
                            trlabexercise.SelectedNode.Expand()
             
                            Exit For
                        Else
                            trlabexercise.SelectedNode.Collapse()
                        End If
                    Next

                End If
            Next
        Next
    End Sub
#End Region
#Region "procedure to reset the pariticular lab, all the labs in that section"
    ''' <summary>
    ''' Acts on the caption that NodeMouseClick set: the single-lab caption resets lab_name, and
    ''' "Reset all labs" resets the section or vendor group chosen by strparentnode and
    ''' strparentnode1. The single-lab path restores the cursor inside proctoreset_particularlab.
    ''' </summary>
    Private Sub mnuresetlabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuresetlabs.Click
        Me.Cursor = Cursors.WaitCursor
        If mnuresetlabs.Text = "Reset the lab to default values" Then
            proctoreset_particularlab()
        ElseIf mnuresetlabs.Text = "Reset all labs" Then
            If MsgBox("Do you want to reset all labs in this section ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Me.Cursor = Cursors.Default
                Me.TopMost = False
            Else
                proctoreset_labsinsection()
                procto_changeforecolor_oftreenode()
                Me.Cursor = Cursors.Default
                Me.TopMost = False
            End If
        End If
    End Sub
#End Region
#Region "procedure to reset all the labs in that section"
    ''' <summary>
    ''' Resets the labs under the root whose text equals strparentnode. If strparentnode1 is empty,
    ''' every child and grandchild is reset; otherwise only the child with that caption and its labs
    ''' are reset. Each lab goes to the Cisco or Juniper reset according to its path extension, so
    ''' vendor group nodes, which have no extension, are skipped.
    ''' </summary>
    Private Sub proctoreset_labsinsection()
        Dim pnt As TreeNode
        Dim strtmpnodename, strtmplabname As String
        Dim intlabind As Integer
        Dim strlabpathextension As String
        strtmpnodename = ""
        strtmplabname = ""
        intlabind = 0
        strlabpathextension = ""
        For Each pnt In trlabexercise.Nodes

            If Trim(pnt.Text) = Trim(strparentnode) Then

                strtmpnodename = pnt.Text
                strtmpnodename = Trim(strtmpnodename)
                For Each cnode As TreeNode In pnt.Nodes

                    strtmplabname = cnode.Text
                    strtmplabname = Trim(strtmplabname)
                    If strparentnode1 <> "" Then
                        If strtmplabname = strparentnode1 Then
                            intlabind = fetch_labindexfor_labname(strtmplabname)
                            strlabpathextension = functiontoret_labpathextension(strtmplabname)
                            If strlabpathextension = "exp" Then
                                proctorest_cisco_labs(intlabind)
                            ElseIf strlabpathextension = "jcf" Then
                                proctorest_juniper_labs(intlabind)
                            End If

                            For Each cname As TreeNode In cnode.Nodes
                                strtmplabname = cname.Text
                                strtmplabname = Trim(strtmplabname)
                                intlabind = fetch_labindexfor_labname(strtmplabname)
                                strlabpathextension = functiontoret_labpathextension(strtmplabname)
                                If strlabpathextension = "exp" Then
                                    proctorest_cisco_labs(intlabind)
                                ElseIf strlabpathextension = "jcf" Then
                                    proctorest_juniper_labs(intlabind)
                                End If
                            Next
                        End If
                    Else
                        If strparentnode1 = "" Then
                            intlabind = fetch_labindexfor_labname(strtmplabname)
                            strlabpathextension = functiontoret_labpathextension(strtmplabname)
                            If strlabpathextension = "exp" Then
                                proctorest_cisco_labs(intlabind)
                            ElseIf strlabpathextension = "jcf" Then
                                proctorest_juniper_labs(intlabind)
                            End If
                            For Each cname As TreeNode In cnode.Nodes
                                strtmplabname = cname.Text
                                strtmplabname = Trim(strtmplabname)
                                intlabind = fetch_labindexfor_labname(strtmplabname)
                                strlabpathextension = functiontoret_labpathextension(strtmplabname)
                                If strlabpathextension = "exp" Then
                                    proctorest_cisco_labs(intlabind)
                                ElseIf strlabpathextension = "jcf" Then
                                    proctorest_juniper_labs(intlabind)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region
#Region "procedure to reset the particular lab"
    ''' <summary>
    ''' Resets the single lab in lab_name. The index and extension are looked up before the prompt,
    ''' and after a confirmed reset the whole tree is repainted. The same confirmation message is
    ''' shown whether or not the lab is the one currently loaded.
    ''' </summary>
    Private Sub proctoreset_particularlab()
        Dim intlabind1, intlabind2 As Integer
        Dim labpathextension As String
        Dim PosOfData As Integer = 0  'Integer variable to store the position of data in the file

        intlabind1 = fetch_labindexfor_labname(lab_name)
        labpathextension = functiontoret_labpathextension(lab_name)
        If MsgBox("Do you want to reset this lab?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Me.TopMost = False
        Else
            If labpathextension = "exp" Then
                proctorest_cisco_labs(intlabind1)
            ElseIf labpathextension = "jcf" Then
                proctorest_juniper_labs(intlabind1)
            End If
            procto_changeforecolor_oftreenode()
            If intlabind1 = gintlabind Then
                MsgBox("Lab has been reset to default values", MsgBoxStyle.OkOnly, "Reset Lab")
            Else
                MsgBox("Lab has been reset to default values", MsgBoxStyle.OkOnly, "Reset Lab")
            End If
            Me.TopMost = False
            Me.Cursor = Cursors.Default
        End If
    End Sub
#End Region
#Region "restore juniper switch lab"
    ''' <summary>
    ''' Resets one Juniper lab. It reads the saved configuration file name from column 7, deletes
    ''' that file and its .tbl and .txt files with the same base name from user_conf, clears the
    ''' flags for this labind in the three tables, and marks lab_reset. If the row is missing, the
    ''' name stays "" and the path points at the user_conf folder itself, which File.Exists reports
    ''' as False, so nothing is deleted.
    ''' </summary>
    Private Sub proctorest_juniper_labs(ByVal intlabind As Integer)
        Dim strjunosfilename, strjunostblfilename, strjunostxtfilename As String
        Dim strsearch() As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        strjunosfilename = ""
        strjunostxtfilename = ""
        strjunostblfilename = ""
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
        Dim strfilename As String
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, conn)
        sdr1 = mycommand.ExecuteReader
        If sdr1.HasRows = True Then
            sdr1.Read()
            strjunosfilename = IIf(IsDBNull(sdr1(7)), "NA", sdr1(7))
        End If
        sdr1.Close()
        If strjunosfilename <> "" And strjunosfilename <> "NA" Then
            strsearch = Split(strjunosfilename, ".")
            strjunostblfilename = strsearch(0)
            strjunostxtfilename = strsearch(0)
            strjunostblfilename = App_path() & "\user_conf\" & strjunostblfilename & ".tbl"
            strjunostxtfilename = App_path() & "\user_conf\" & strjunostxtfilename & ".txt"
        End If
        strfilename = App_path() & "\user_conf\" & strjunosfilename
        If System.IO.File.Exists(strfilename) Then
            System.IO.File.Delete(strfilename)
        End If
        If System.IO.File.Exists(strjunostblfilename) Then
            System.IO.File.Delete(strjunostblfilename)
        End If
        If System.IO.File.Exists(strjunostxtfilename) Then
            System.IO.File.Delete(strjunostxtfilename)
        End If
        ' Unlike the full reset, these updates are limited to one labind and also set lab_reset to
        ' yes.
        mycommand = New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_reset=yes,lab_conf_filename='NA' where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update Lab_DemoAnswers set labsuccess=no where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update LabDemoConsole_Answers set userans=no where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        conn.Close()

    End Sub
#End Region
#Region "procedure to restore cisco lab"
    ''' <summary>
    ''' Resets one Cisco lab: it deletes the saved configuration file and its .txt file with the
    ''' same base name, then clears this labind's flags and marks lab_reset. For "NA" the split has
    ''' one piece, so only the "NA" path is checked, and it does not exist.
    ''' </summary>
    Private Sub proctorest_cisco_labs(ByVal intlabind As Integer)
        Dim strciscoiosfilename, strfilename, strtmpciscofilename, strciscotxtfilename As String
        Dim strsearch() As String
        Dim mycommand As OleDbCommand
        Dim sdr1 As OleDbDataReader
        strciscoiosfilename = ""
        strtmpciscofilename = ""
        strciscotxtfilename = ""
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, conn)
        sdr1 = mycommand.ExecuteReader
        If sdr1.HasRows = True Then
            sdr1.Read()
            strciscoiosfilename = IIf(IsDBNull(sdr1(7)), "NA", sdr1(7))
        End If
        sdr1.Close()
        strfilename = App_path() & "\user_conf\" & strciscoiosfilename
        If System.IO.File.Exists(strfilename) Then
            System.IO.File.Delete(strfilename)
        End If
        strsearch = Split(strciscoiosfilename, ".")
        If UBound(strsearch) > 0 Then
            strtmpciscofilename = strsearch(0)
            strtmpciscofilename = strtmpciscofilename & ".txt"
            strfilename = App_path() & "\user_conf\" & strtmpciscofilename
            If System.IO.File.Exists(strfilename) Then
                System.IO.File.Delete(strfilename)
            End If
        End If
        mycommand = New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_reset=yes,lab_conf_filename='NA' where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update Lab_DemoAnswers set labsuccess=no where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        mycommand = New OleDbCommand("update LabDemoConsole_Answers set userans=no where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        conn.Close()
    End Sub
#End Region
#Region "procedure used to view the lab in manual"
    Private Sub mnuviewlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuviewlab.Click
        ' save_labcompleted runs before the manual moves, as it also does when a lab is loaded.
        save_labcompleted()
        View_LabManual()
    End Sub
#End Region
#Region "procedure to load the lab in simulator"
    ''' <summary>
    ''' Loads the selected lab into a simulator. Empty marker files under App_path\labs show which
    ''' simulator or GUI is running; they are read first, and a conflicting one cancels the load. On
    ''' success it sets gintlabind and gstrlab_type, loads the lab, shows its page in the manual,
    ''' repaints the previous lab and records prevlab_name. Every refusal sets lab_name back to
    ''' prevlab_name and clears gintlabind and gstrlab_type.
    ''' </summary>
    Friend Sub mnuloadlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuloadlab.Click
        Dim strlabpath As String
        Dim labpath(), tmplabpath() As String
        Dim strtmplabextension As String
        Dim blnisciscoswsimrunning As Boolean
        Dim blnisjuniperswsimrunning As Boolean
        Dim blnisciscoswsimguirunning As Boolean
        Dim blnisjuniperswsimguirunning As Boolean
        blnisciscoswsimrunning = check_ciscoswsim_fileexists()
        blnisjuniperswsimrunning = check_juniperswsim_fileexists()
        blnisciscoswsimguirunning = check_ciscoswsimgui_fileexists()
        blnisjuniperswsimguirunning = check_juniperswsimgui_fileexists()
        save_labcompleted()
        ' If a lab was already open, its index moves to gintprevlabind before the counters are
        ' cleared, so its node can be repainted after the new load.
        If gintlabind Then gintprevlabind = gintlabind 'if gintlabind<>0,if the prev lab is not closed but user opens anothe lab
        gintlabcomplete = 0
        intlabattemptedcnt = 0
        gblnlabsuccess = False
        strlabpath = ""
        Dim tmplabfile As String
        Dim filenumber As Integer
        filenumber = FreeFile()
        FileOpen(filenumber, App_path() & "\load_labs_demo.txt", OpenMode.Input)
        ' Uses the same "labname" then next-line lookup as functiontoret_labpathextension,
        ' including the rule that a blank line stops the search with a message.
        Do Until EOF(filenumber)
            tmplabfile = LineInput(filenumber)
            If Trim(tmplabfile) = "" Then
                MsgBox("This version doesn't support this lab", MsgBoxStyle.Information)
                FileClose(filenumber)
                Exit Sub
            End If
            tmplabpath = Split(tmplabfile, "=")
            tmplabpath(0) = Trim(tmplabpath(0))
            tmplabpath(1) = Trim(tmplabpath(1))
            If tmplabpath(0) = "labname" Then
                If tmplabpath(1) = lab_name Then
                    tmplabfile = LineInput(filenumber)
                    tmplabpath = Split(tmplabfile, "=")
                    strlabpath = Trim(tmplabpath(1))
                    Exit Do
                End If
            End If
        Loop
        FileClose(filenumber)
        If strlabpath <> "" Then
            labpath = Split(strlabpath, ".")
            checkfor_simulatoropen()
            If UBound(labpath) > 0 Then
                strtmplabextension = labpath(1)
                ' The argument chooses the database by extension, and the lab is then found by the
                ' current lab_name.
                gintlabind = functoret_labind_forlabname(strtmplabextension)
                If strtmplabextension = "exp" Then
                    gstrlab_type = "cisco"
                    ' For a Cisco lab, a running Juniper simulator or either GUI blocks the load.
                    ' A Cisco simulator that is already running is not a conflict: it is reused by
                    ' skipping callingmainform.
                    If blnisjuniperswsimrunning = True Then
                        MsgBox("Juniper Switch Simulator is running,please close it to load the cisco switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    If blnisciscoswsimguirunning = True Then
                        MsgBox("Cisco Switch Simulator GUI is running,please close it to load the cisco switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    If blnisjuniperswsimguirunning = True Then
                        MsgBox("Juniper Switch Simulator GUI is running,please close it to load the cisco switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    Me.Cursor = Cursors.WaitCursor
                   
                    Dim cisco_switchsim_obj As New dllCiscoSwitchsim.clsciscoswitchsim
                    cisco_switchsim_obj.getdatabase_path = App_path()
                    MessageBox.Show("Lab has been successfully loaded into the simulator", "Switch Simulator")
                    ' The main form starts only when no Cisco marker file existed at the start of
                    ' this click; the marker is then created so that later loads reuse the open
                    ' simulator.
                    If blnisciscoswsimrunning = False Then
                        cisco_switchsim_obj.callingmainform()
                    End If
                    create_ciscoswsimfile()
                    cisco_switchsim_obj.loadthelab(strlabpath, lab_name)
                    View_LabManual()
                    proctochange_forecolorof_previousnode()
                    Me.Cursor = Cursors.Default
                    Me.TopMost = False
                ElseIf strtmplabextension = "jcf" Then
                    ' Juniper path, mirroring the Cisco one: a running Cisco simulator or either
                    ' GUI blocks the load, and a running Juniper simulator is reused.
                    gstrlab_type = "juniper"
                    If blnisciscoswsimrunning = True Then
                        MsgBox("Cisco Switch Simulator is running,please close it to load the Juniper Switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    If blnisciscoswsimguirunning = True Then
                        MsgBox("Cisco Switch Simulator GUI is running,please close it to load the juniper switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    If blnisjuniperswsimguirunning = True Then
                        MsgBox("Juniper Switch Simulator GUI is running,please close it to load the juniper switch simulator lab")
                        lab_name = prevlab_name
                        Call View_LabManual()
                        Me.TopMost = False
                        gintlabind = 0
                        gstrlab_type = ""
                        Exit Sub
                    End If
                    Me.Cursor = Cursors.WaitCursor
                    Dim juniper_switchsim_obj As New dllJuniperSwitchsim.clsjuniperswitchsim
                    juniper_switchsim_obj.getdatabase_path = App_path()
                    MessageBox.Show("Lab has been successfully loaded into the simulator", "Switch Simulator")
                    If blnisjuniperswsimrunning = False Then
                        juniper_switchsim_obj.callingmainform()
                    End If
                    create_juniperswsimfile()
                    juniper_switchsim_obj.loadthelab(strlabpath, lab_name)
                    View_LabManual()
                    proctochange_forecolorof_previousnode()
                    Me.Cursor = Cursors.Default
                    Me.TopMost = False
                End If
            Else
                ' A path with no dot has no extension, so it is treated as a lab this version
                ' cannot load.
                MsgBox("Demo version doesn't support this lab", MsgBoxStyle.Critical, "Switch Simulator")
                View_LabManual()
                Exit Sub
            End If
        Else
            MsgBox("Demo version doesn't support this lab", MsgBoxStyle.Critical, "Switch Simulator")
            View_LabManual()
            Exit Sub
        End If
        ' Reached only when a load went through; every refusal path exits earlier, so prevlab_name
        ' always names the last lab that was loaded successfully.
        prevlab_name = lab_name
    End Sub
    ''' <summary>
    ''' Returns the labind for lab_name from the database chosen by the given extension ("exp" or
    ''' "jcf"). It returns 0 when the extension is empty or no row matches.
    ''' </summary>
    Private Function functoret_labind_forlabname(ByVal strtmptext As String) As Integer
        Dim mycommand As OleDbCommand
        Dim odr_switchsims As OleDbDataReader
        Dim strconnection As String = ""
        Dim conn As OleDbConnection = Nothing
        If strtmptext <> "" Then
            If strtmptext = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf strtmptext = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("select labind from Lab_DemoExercises where labname=?", conn)
            mycommand.Parameters.AddWithValue("@labname", If(lab_name, ""))
            odr_switchsims = mycommand.ExecuteReader
            If odr_switchsims.HasRows = True Then
                odr_switchsims.Read()
                functoret_labind_forlabname = CInt(odr_switchsims(0))
            End If

            odr_switchsims.Close()
            conn.Close()
        End If
    End Function
    ''' <summary>
    ''' Creates the empty marker file that check_ciscoswsim_fileexists looks for. The stream that
    ''' File.Create returns is closed straight away, so the file is not left locked.
    ''' </summary>
    Private Sub create_ciscoswsimfile()
        Dim strciscoswpath As String
        Dim fcisco_switchsim As System.IO.FileStream = Nothing
        strciscoswpath = App_path() & "\labs\cisco_switchsim.txt"
        If Not System.IO.File.Exists(strciscoswpath) Then
            fcisco_switchsim = System.IO.File.Create(strciscoswpath)
            fcisco_switchsim.Close()
        End If
    End Sub
    ''' <summary>
    ''' Juniper counterpart of create_ciscoswsimfile, creating the marker file that
    ''' check_juniperswsim_fileexists looks for.
    ''' </summary>
    Private Sub create_juniperswsimfile()
        Dim strjuniperswpath As String
        Dim fjuniper_switchsim As System.IO.FileStream = Nothing
        strjuniperswpath = App_path() & "\labs\juniper_switchsim.txt"
        If Not System.IO.File.Exists(strjuniperswpath) Then
            fjuniper_switchsim = System.IO.File.Create(strjuniperswpath)
            fjuniper_switchsim.Close()
        End If
    End Sub
#End Region
#Region "To bookmark the lab"
    ''' <summary>
    ''' Acts on the caption that NodeMouseClick set. The single-lab captions work on lab_name and
    ''' then update that node's font. The "all" captions work on the section or vendor group chosen
    ''' by strparentnode and strparentnode1. Clearing a single bookmark asks for confirmation first;
    ''' the other three actions do not.
    ''' </summary>
    Private Sub mnubookmarklab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnubookmarklab.Click
        Dim labind As Integer
        labind = fetch_labindexfor_labname(lab_name)
        If mnubookmarklab.Text = "Clear bookmark" Then
            If MsgBox("Do you want to clear the bookmark ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Me.Cursor = Cursors.Default
                Me.TopMost = False
            Else
                proctoto_update_clearbookmarks_forsection(labind, lab_name)
                update_nodefont_afterbookmark("cl")
                Me.TopMost = False
            End If
        ElseIf mnubookmarklab.Text = "Bookmark lab" Then
            proctoto_update_bookmarkedlabs(labind)
            update_nodefont_afterbookmark("bk")
            Me.TopMost = False
        ElseIf mnubookmarklab.Text = "Bookmark all labs" Then
            update_tablefor_bookmarked_section()
            Me.TopMost = False
        ElseIf mnubookmarklab.Text = "Clear all bookmarks" Then
            update_tablefor_clearedbookmarked_section()
            Me.TopMost = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the bookmark on the labs under the root named by strparentnode. With strparentnode1
    ''' empty, every child and grandchild that has an index is bookmarked, made bold and expanded.
    ''' Otherwise update_treeviewnodefor_bookmarkflag handles only the vendor group with that
    ''' caption.
    ''' </summary>
    Private Sub update_tablefor_bookmarked_section()
        Dim strfstfullname, strtmplabname As String
        Dim intlabind As Integer
        strfstfullname = ""
        strtmplabname = ""
        intlabind = 0
        For Each pnt As TreeNode In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strfstfullname = pnt.Text
                strfstfullname = Trim(strfstfullname)
                For Each cnode As TreeNode In pnt.Nodes
                    strtmplabname = cnode.Text
                    strtmplabname = Trim(strtmplabname)
                    If strparentnode1 = "" Then
                        intlabind = fetch_labindexfor_labname(strtmplabname)
                        ' Nodes with index 0, such as vendor group captions, are neither stored
                        ' nor made bold.
                        If intlabind Then
                            proctoto_update_bookmarkedlabs_forsection(intlabind, strtmplabname)
                            trlabexercise.BeginUpdate()
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                            trlabexercise.EndUpdate()
                            pnt.Expand()
                        End If
                        For Each cname As TreeNode In cnode.Nodes
                            strtmplabname = cname.Text
                            strtmplabname = Trim(strtmplabname)
                            intlabind = fetch_labindexfor_labname(strtmplabname)
                            If intlabind Then
                                proctoto_update_bookmarkedlabs_forsection(intlabind, strtmplabname)
                                trlabexercise.BeginUpdate()
                                cname.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                trlabexercise.EndUpdate()
                                cnode.Expand()
                                pnt.Expand()
                            End If
                        Next
                    ElseIf strparentnode1 <> "" Then
                        update_treeviewnodefor_bookmarkflag(pnt, cnode)
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets lab_bookmarked=yes for one labind in the database chosen by the lab's extension. If the
    ''' name has no extension, the connection string stays "" and the open fails with a message box.
    ''' </summary>
    Private Sub proctoto_update_bookmarkedlabs_forsection(ByVal intlabind As Integer, ByVal strtmplabname As String)
        Dim mycommand As OleDbCommand
        Dim conn As OleDbConnection = Nothing
        Dim tmplabpath, strconnection As String
        tmplabpath = functiontoret_labpathextension(strtmplabname)
        strconnection = ""
        If tmplabpath = "exp" Then
            strconnection = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
        ElseIf tmplabpath = "jcf" Then
            strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
        End If
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=yes where labind=" & intlabind, conn)
        mycommand.ExecuteNonQuery()
        conn.Close()
    End Sub
    ''' <summary>
    ''' Clears bookmarks under the root named by strparentnode, either for the whole section or only
    ''' for the vendor group in strparentnode1. Every node reached is set back to a regular font,
    ''' even if it had no index.
    ''' </summary>
    Private Sub update_tablefor_clearedbookmarked_section()
        Dim strfstfullname, strtmplabname As String
        Dim intlabind As Integer
        strfstfullname = ""
        strtmplabname = ""
        intlabind = 0
        For Each pnt As TreeNode In trlabexercise.Nodes
            If Trim(pnt.Text) = Trim(strparentnode) Then
                strfstfullname = pnt.Text
                strfstfullname = Trim(strfstfullname)
                For Each cnode As TreeNode In pnt.Nodes
                    strtmplabname = cnode.Text
                    strtmplabname = Trim(strtmplabname)
                    If strparentnode1 = "" Then
                        intlabind = fetch_labindexfor_labname(strtmplabname)
                        proctoto_update_clearbookmarks_forsection(intlabind, strtmplabname)
                        cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                        pnt.Expand()
                        For Each cname As TreeNode In cnode.Nodes
                            strtmplabname = cname.Text
                            strtmplabname = Trim(strtmplabname)
                            intlabind = fetch_labindexfor_labname(strtmplabname)
                            proctoto_update_clearbookmarks_forsection(intlabind, strtmplabname)
                            cname.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            pnt.Expand()
                        Next
                    ElseIf strparentnode1 <> "" Then
                        If strtmplabname = strparentnode1 Then
                            intlabind = fetch_labindexfor_labname(strtmplabname)
                            proctoto_update_clearbookmarks_forsection(intlabind, strtmplabname)
                            cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            pnt.Expand()
                            For Each cname As TreeNode In cnode.Nodes
                                strtmplabname = cname.Text
                                strtmplabname = Trim(strtmplabname)
                                intlabind = fetch_labindexfor_labname(strtmplabname)
                                proctoto_update_clearbookmarks_forsection(intlabind, strtmplabname)
                                cname.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                pnt.Expand()
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Bookmarks cnode and every lab under it when cnode's caption equals strparentnode1, making
    ''' each one bold and expanding cnode and the node passed as n2. Nodes with index 0 are skipped.
    ''' </summary>
    Private Sub update_treeviewnodefor_bookmarkflag(ByVal n2 As TreeNode, ByVal cnode As TreeNode)
        Dim tmplabpathextension, tmplabname As String
        Dim intlabind As Integer
        tmplabpathextension = ""
        tmplabname = ""
        intlabind = 0
        tmplabname = cnode.Text
        tmplabname = Trim(tmplabname)
        If tmplabname = strparentnode1 Then
            intlabind = fetch_labindexfor_labname(tmplabname)
            If intlabind Then
                proctoto_update_bookmarkedlabs_forsection(intlabind, tmplabname)
                trlabexercise.BeginUpdate()
                cnode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                trlabexercise.EndUpdate()
                cnode.Expand()
                n2.Expand()
            End If
            For Each cnode1 As TreeNode In cnode.Nodes
                tmplabname = cnode1.Text
                tmplabname = Trim(tmplabname)
                intlabind = fetch_labindexfor_labname(tmplabname)
                If intlabind Then
                    proctoto_update_bookmarkedlabs_forsection(intlabind, tmplabname)
                    trlabexercise.BeginUpdate()
                    cnode1.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.EndUpdate()
                    cnode.Expand()
                    n2.Expand()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Passes "cl" (clear, regular font) or "bk" (bookmark, bold font) on to the tree search that
    ''' finds lab_name; it does not touch the database itself.
    ''' </summary>
    Private Sub update_nodefont_afterbookmark(ByVal strtmpstat As String)
        Dim strtmplabname, strlocalpath As String
        Dim intlabind As Integer
        strtmplabname = ""
        strlocalpath = ""
        intlabind = 0
        SearchTheTreeView(trlabexercise, strtmpstat)
    End Sub

    ''' <summary>
    ''' Searches the tree depth first for nodes whose text equals lab_name exactly, without
    ''' trimming. It applies the font for strtmpstat, expands the node and clears the selection if
    ''' that node was selected. It always returns Nothing; the only effect is on nodes.
    ''' </summary>
    Private Function SearchTheTreeView(TV As TreeView, ByVal strtmpstat As String) As TreeNode
        NodesThatMatch.Clear()
        For Each node As TreeNode In TV.Nodes
            If node.Text = lab_name Then
                If strtmpstat = "cl" Then
                    node.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                ElseIf strtmpstat = "bk" Then
                    trlabexercise.BeginUpdate()
                    node.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.EndUpdate()
                End If
                node.Expand()
                If node.IsSelected = True Then
                    trlabexercise.SelectedNode = Nothing
                End If
                Exit For
            Else
                RecursiveSearch(node, lab_name, strtmpstat)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Recursive step of the search. Exit For ends only the loop at the current level, so the
    ''' caller's loop goes on and a node with the same text elsewhere in the tree can also be
    ''' updated.
    ''' </summary>
    Private Sub RecursiveSearch(treeNode As TreeNode, TextToFind As String, strtmpstat As String)
        For Each node As TreeNode In treeNode.Nodes
            If node.Text = TextToFind Then
                If strtmpstat = "cl" Then
                    node.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                ElseIf strtmpstat = "bk" Then
                    trlabexercise.BeginUpdate()
                    node.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.EndUpdate()
                End If
                node.Expand()
                If node.IsSelected = True Then
                    trlabexercise.SelectedNode = Nothing
                End If
                Exit For
            Else
                RecursiveSearch(node, TextToFind, strtmpstat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets lab_bookmarked=yes for one labind, choosing the database from lab_name's extension. It
    ''' does nothing when that name has no extension.
    ''' </summary>
    Private Sub proctoto_update_bookmarkedlabs(ByVal intlabind As Integer)
        Dim mycommand As OleDbCommand
        Dim conn As OleDbConnection = Nothing
        Dim strconnection, tmplabpath As String
        tmplabpath = functiontoret_labpathextension(lab_name)
        strconnection = ""
        If tmplabpath <> "" Then
            If tmplabpath = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmplabpath = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=yes where labind=" & intlabind, conn)
            mycommand.ExecuteNonQuery()
            conn.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the bookmark for one labind, choosing the database from the given name's extension.
    ''' It does nothing when the name has no extension, which is the case for vendor group captions.
    ''' </summary>
    Private Sub proctoto_update_clearbookmarks_forsection(ByVal intlabind As Integer, ByVal strtmplabname As String)
        Dim mycommand As OleDbCommand
        Dim conn As OleDbConnection = Nothing
        Dim tmplabpath, strconnection As String
        tmplabpath = functiontoret_labpathextension(strtmplabname)
        strconnection = ""
        If tmplabpath <> "" Then
            If tmplabpath = "exp" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
            ElseIf tmplabpath = "jcf" Then
                strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
            End If
            Try
                conn = New OleDbConnection(strconnection)
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mycommand = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no where labind=" & intlabind, conn)
            mycommand.ExecuteNonQuery()
            conn.Close()
        End If
    End Sub
#End Region
#Region "Function to check whether the file exists"
    ''' <summary>
    ''' A simulator counts as running only because its marker file exists; the file's content is
    ''' never read.
    ''' </summary>
    Private Function check_ciscoswsim_fileexists() As Boolean
        Dim strciscoswpath As String
        strciscoswpath = App_path() & "\labs\cisco_switchsim.txt"
        If System.IO.File.Exists(strciscoswpath) Then
            check_ciscoswsim_fileexists = True
        Else
            check_ciscoswsim_fileexists = False
        End If
    End Function

    ''' <summary>
    ''' Checks for the Cisco GUI marker file; this form never creates it.
    ''' </summary>
    Private Function check_ciscoswsimgui_fileexists() As Boolean
        Dim strciscoswpath As String
        strciscoswpath = App_path() & "\labs\cisco_switchsimgui.txt"
        If System.IO.File.Exists(strciscoswpath) Then
            check_ciscoswsimgui_fileexists = True
        Else
            check_ciscoswsimgui_fileexists = False
        End If
    End Function

    ''' <summary>
    ''' Checks for the Juniper simulator marker file that create_juniperswsimfile writes.
    ''' </summary>
    Private Function check_juniperswsim_fileexists() As Boolean
        Dim strjuniperswpath As String
        strjuniperswpath = App_path() & "\labs\juniper_switchsim.txt"
        If System.IO.File.Exists(strjuniperswpath) Then
            check_juniperswsim_fileexists = True
        Else
            check_juniperswsim_fileexists = False
        End If
    End Function
    ''' <summary>
    ''' Checks for the Juniper GUI marker file; this form never creates it.
    ''' </summary>
    Private Function check_juniperswsimgui_fileexists() As Boolean
        Dim strjuniperswpath As String
        strjuniperswpath = App_path() & "\labs\juniper_switchsimgui.txt"
        If System.IO.File.Exists(strjuniperswpath) Then
            check_juniperswsimgui_fileexists = True
        Else
            check_juniperswsimgui_fileexists = False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Runs when the File menu is clicked and sets which of its items are enabled. "Reset all labs"
    ''' is enabled if any row in either database has column 4 True, and "View" and "Clear all
    ''' bookmarks" are enabled if any row has column 8 True. Each scan stops at the first True. If
    ''' it never finds one, the flag keeps the last row's False, or its default False for an empty
    ''' table.
    ''' </summary>
    Private Sub mnufile_Click(sender As Object, e As EventArgs) Handles mnufile.Click
        Dim conn As OleDbConnection = Nothing
        Dim strconnection As String = ""
        Dim mycommand As OleDbCommand
        Dim sdr_database As OleDbDataReader
        Dim blncisconlabcompleted, blncisconcheckbookmark As Boolean
        Dim blnjniperlabcompleted, blnjuniperbookmarked As Boolean
        strconnection = "provider=microsoft.jet.oledb.4.0;" + "Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<cisco-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr_database = mycommand.ExecuteReader
        While sdr_database.Read()
            blncisconlabcompleted = CBool(sdr_database(4))
            If blncisconlabcompleted = True Then
                Exit While
            End If
        End While
        sdr_database.Close()
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr_database = mycommand.ExecuteReader
        While sdr_database.Read()
            blncisconcheckbookmark = CBool(sdr_database(8))
            If blncisconcheckbookmark = True Then
                Exit While
            End If
        End While
        sdr_database.Close()
        conn.Close()
        strconnection = ""
        strconnection = "provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;" + "Jet OLEDB:Database Password=<juniper-db-password>"
        Try
            conn = New OleDbConnection(strconnection)
            conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr_database = mycommand.ExecuteReader
        While sdr_database.Read()
            blnjniperlabcompleted = CBool(sdr_database(4))
            If blnjniperlabcompleted = True Then
                Exit While
            End If
        End While
        sdr_database.Close()
        mycommand = New OleDbCommand("select * from Lab_DemoExercises", conn)
        sdr_database = mycommand.ExecuteReader
        While sdr_database.Read()
            blnjuniperbookmarked = CBool(sdr_database(8))
            If blnjuniperbookmarked = True Then
                Exit While
            End If
        End While
        sdr_database.Close()
        conn.Close()
        If blncisconlabcompleted = True Or blnjniperlabcompleted = True Then
            mnuresetalllabs.Enabled = True
        Else
            mnuresetalllabs.Enabled = False
        End If
        If blnjuniperbookmarked = True Or blncisconcheckbookmark = True Then
            mnuviewbookmarkedlabs.Enabled = True
            mnuclearallbookmarks.Enabled = True
        Else
            mnuviewbookmarkedlabs.Enabled = False
            mnuclearallbookmarks.Enabled = False
        End If

    End Sub
 
End Class
