Imports System.Data.OleDb

''' <summary>
''' The console window: each line typed after the prompt goes to the module's matcher
''' (commandcheck1), and its answer, show output and new prompt are written back. Keys are taken
''' in KeyDown with SuppressKeyPress, so the control inserts nothing itself (Enter, Tab and the
''' arrows behave the same on Mono), and the typed line is read from the last line of the text.
''' Only module members that the GUI simulator's copy of the module also has are used here; the
''' network diagram button, the lab check and the closing belong to each project's own piece.
''' </summary>
Partial Public Class frmconsole
    Inherits System.Windows.Forms.Form

    ' The prompt written at the start of the last line; the typed text follows it.
    Private strcurprompt As String = ""
    ' True while "Press RETURN to get started!" waits for Enter.
    Private blnstartbanner As Boolean
    ' Index in CommandHistory that Up and Down recall next.
    Private inthistory As Integer

    ' Runs after a load and after each command in the project that has a lab check.
    Partial Private Sub proctocheck_consolelab()
    End Sub

    Private Sub frmconsole_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' History is read from index 1 by "show history"; ipaddarr is grown by the ip address code.
        ReDim CommandHistory(0)
        ReDim ipaddarr(0)
        inthistory = 1
        proctostart_console()
    End Sub

    ''' <summary>
    ''' Clears the screen for the current device (after a load or a device change) and waits for
    ''' Enter before showing its prompt.
    ''' </summary>
    Friend Sub proctostart_console()
        moredisp = False
        outputdisp = False
        buffer1 = ""
        response = "nill"
        txtconsole.Text = ""
        strcurprompt = ""
        proctowrite_text(vbLf & "Press RETURN to get started!" & vbLf & vbLf)
        blnstartbanner = True
        proctocheck_consolelab()
        txtconsole.Focus()
    End Sub

    Private Sub proctowrite_text(ByVal strtext As String)
        txtconsole.AppendText(Replace(strtext, vbCrLf, vbLf))
        txtconsole.SelectionStart = txtconsole.TextLength
        txtconsole.ScrollToCaret()
    End Sub

    Private Sub proctowrite_prompt()
        strcurprompt = device & prompt
        proctowrite_text(strcurprompt)
    End Sub

    ' The text typed after the prompt on the last line.
    Private Function functoret_typedtext() As String
        Dim strlines() As String = txtconsole.Lines
        If strlines.Length = 0 Then Return ""
        Return Mid(strlines(UBound(strlines)), Len(strcurprompt) + 1)
    End Function

    ' Replaces the typed text on the last line (history recall and completion).
    Private Sub procto_replacetypedtext(ByVal strnew As String)
        Dim inttyped As Integer = Len(functoret_typedtext())
        txtconsole.Select(txtconsole.TextLength - inttyped, inttyped)
        txtconsole.SelectedText = strnew
        txtconsole.SelectionStart = txtconsole.TextLength
    End Sub

    Private Sub txtconsole_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtconsole.PreviewKeyDown
        ' Tab completes the command instead of moving the focus.
        If e.KeyCode = Keys.Tab Then e.IsInputKey = True
    End Sub

    Private Sub txtconsole_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtconsole.KeyDown
        ' A pending --More--: Space shows the next page, Enter the next line, any other key stops.
        If moredisp Then
            If e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Menu Then Exit Sub
            e.SuppressKeyPress = True
            txtconsole.Select(txtconsole.TextLength - Len(" --More-- "), Len(" --More-- "))
            txtconsole.SelectedText = ""
            If e.KeyCode = Keys.Space Then
                proctodisp_morepage(20)
            ElseIf e.KeyCode = Keys.Enter Then
                proctodisp_morepage(1)
            Else
                moredisp = False
                proctowrite_prompt()
            End If
            Exit Sub
        End If
        txtconsole.SelectionStart = txtconsole.TextLength
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            procfor_enterkey()
        ElseIf blnstartbanner Then
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True
            procfor_tabkey()
        ElseIf e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            e.SuppressKeyPress = True
            procfor_historykey(e.KeyCode)
        ElseIf e.Control And e.KeyCode = Keys.Z Then
            e.SuppressKeyPress = True
            procfor_ctrlz()
        ElseIf e.KeyCode = Keys.Left Or e.KeyCode = Keys.Back Then
            ' The prompt itself cannot be erased.
            If functoret_typedtext() = "" Then e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.OemQuestion And e.Shift Then
            e.SuppressKeyPress = True
            procfor_helpkey()
        End If
    End Sub

    Private Sub txtconsole_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtconsole.KeyPress
        ' '?' from a layout where KeyDown does not see Shift+OemQuestion.
        If e.KeyChar = "?"c Then
            e.Handled = True
            If Not moredisp And Not blnstartbanner Then procfor_helpkey()
        End If
    End Sub

    Private Sub procfor_enterkey()
        Dim strtyped As String = functoret_typedtext()
        If blnstartbanner Then
            blnstartbanner = False
            txtconsole.Text = ""
            proctowrite_prompt()
            Exit Sub
        End If
        proctowrite_text(vbLf)
        strtyped = Trim_spaces(Trim(strtyped))
        If strtyped <> "" Then
            ReDim Preserve CommandHistory(UBound(CommandHistory) + 1)
            CommandHistory(UBound(CommandHistory)) = strtyped
            inthistory = UBound(CommandHistory) + 1

            query_rec = strtyped
            CommandFound = False
            AmbiguousCommand = False
            incompcmd = False
            cmdstatus = False
            response = "nill"
            buffer1 = ""
            commandcheck1()
            proctocheck_consolelab()

            If AmbiguousCommand Then
                proctowrite_text("% Ambiguous command:  """ & strtyped & """" & vbLf)
            ElseIf CommandFound = False Then
                proctowrite_text(Space(Len(strcurprompt)) & "^" & vbLf & "% Invalid input detected at '^' marker." & vbLf & vbLf)
            ElseIf incompcmd Then
                proctowrite_text("% Incomplete command." & vbLf & vbLf)
            Else
                If response <> "" And response <> "nill" Then proctowrite_text(response & vbLf)
                If buffer1 <> "" Then
                    showdisp = Split(Replace(buffer1, vbCrLf, vbLf), vbLf)
                    screens = 0
                    proctodisp_morepage(20)
                    Exit Sub
                End If
            End If
        End If
        proctowrite_prompt()
    End Sub

    ' Shows the next intlines lines of the show output in showdisp, then --More-- or the prompt.
    Private Sub proctodisp_morepage(ByVal intlines As Integer)
        Dim i As Integer
        For i = 1 To intlines
            If screens > UBound(showdisp) Then Exit For
            proctowrite_text(showdisp(screens) & vbLf)
            screens = screens + 1
        Next
        If screens <= UBound(showdisp) Then
            moredisp = True
            proctowrite_text(" --More-- ")
        Else
            moredisp = False
            proctowrite_prompt()
        End If
    End Sub

    ' '?': the first-level words starting with the typed text, or the module's list of the next
    ' words once a space is typed.
    Private Sub procfor_helpkey()
        Dim strtyped As String = functoret_typedtext()
        outputdisp = False
        cmd_help = ""
        proctowrite_text("?" & vbLf)
        If InStr(strtyped, " ") = 0 Then
            proctolist_firstlevelcmds(strtyped)
        Else
            proctolist_availablecmds1(Trim_spaces(LTrim(strtyped)) & IIf(strtyped.EndsWith(" "), " ", ""))
        End If
        If outputdisp Then
            proctowrite_text(cmd_help & vbLf & vbLf)
        Else
            proctowrite_text("% Unrecognized command" & vbLf)
        End If
        outputdisp = False
        cont_help1 = False
        proctowrite_prompt()
        proctowrite_text(strtyped)
    End Sub

    Private Sub proctolist_firstlevelcmds(ByVal strtyped As String)
        Dim rshelp As OleDbDataReader
        Dim stritem As String
        Dim cmdhelp As New OleDbCommand("SELECT command, help From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = ? order by command", Connection)
        cmdhelp.Parameters.AddWithValue("@command", strtyped & "%")
        cmdhelp.Parameters.AddWithValue("@commandprompt", prompt)
        cmdhelp.Parameters.AddWithValue("@ref", dev_used_ind)
        cmd_help = "Possible completions"
        rshelp = cmdhelp.ExecuteReader()
        While rshelp.Read()
            stritem = rshelp(0)
            cmd_help = cmd_help & vbCrLf & stritem & Space(40 - Len(stritem)) & IIf(IsDBNull(rshelp(1)), "", rshelp(1))
            outputdisp = True
        End While
        rshelp.Close()
    End Sub

    ' Tab: the last typed word is completed when it leads to a single command word.
    Private Sub procfor_tabkey()
        Dim strtyped As String = functoret_typedtext()
        Dim strwords() As String
        If Trim(strtyped) = "" Or strtyped.EndsWith(" ") Then Exit Sub
        strtyped = Trim_spaces(LTrim(strtyped))
        cmd_left = ""
        commandcomplete(strtyped)
        If cmd_left <> "" And cmd_left <> "Command not found" And cmd_left <> "Ambigiuos Command" Then
            strwords = Split(strtyped, " ")
            strwords(UBound(strwords)) = cmd_left
            procto_replacetypedtext(Join(strwords, " ") & " ")
        End If
    End Sub

    ' Up and Down walk the typed commands in CommandHistory (from index 1).
    Private Sub procfor_historykey(ByVal keycode As Keys)
        If UBound(CommandHistory) = 0 Then Exit Sub
        If keycode = Keys.Up Then
            If inthistory > 1 Then inthistory = inthistory - 1
        ElseIf inthistory <= UBound(CommandHistory) Then
            inthistory = inthistory + 1
        End If
        If inthistory > UBound(CommandHistory) Then
            procto_replacetypedtext("")
        Else
            procto_replacetypedtext(CommandHistory(inthistory))
        End If
    End Sub

    ' Ctrl-Z leaves configuration mode as "end" does.
    Private Sub procfor_ctrlz()
        If InStr(prompt, "(") = 0 Then Exit Sub
        procto_replacetypedtext("")
        proctowrite_text("^Z" & vbLf)
        query_rec = "end"
        CommandFound = False
        AmbiguousCommand = False
        incompcmd = False
        commandcheck1()
        proctowrite_prompt()
    End Sub

    Private Sub cmdexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexit.Click
        Me.Close()
    End Sub

End Class
