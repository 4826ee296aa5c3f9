Imports System.Data.OleDb

''' <summary>
''' Entry class the main program calls: it sets the installation path, opens the simulator's main
''' window and hands a GUI lab from the lab manual to procto_loadlab.
''' </summary>
Public Class clsjuniperswitchgui

    ''' <summary>
    ''' The installation path (App_path of the main program). App_path() of this library returns it.
    ''' </summary>
    Public Property getdatabase_path() As String
        Get
            Return gstrpath
        End Get
        Set(ByVal value As String)
            gstrpath = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the database, loads the default lab and shows the main window without blocking.
    ''' </summary>
    Public Sub callingmainform()
        procto_accdatabase()
        procto_loaddefaultlab()
        Dim frmmain As New JuniperSwitchSimForm
        frmmain.Show()
    End Sub

    ''' <summary>
    ''' lab_path is relative to the installation path and starts with "\", e.g. "\labs\lab1.jcf".
    ''' An open main window then shows the lab's devices and progress.
    ''' </summary>
    Public Sub loadthelab(ByVal lab_path As String, ByVal strlabname As String)
        If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
            procto_accdatabase()
        End If
        procto_loadlab(lab_path, strlabname)
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is JuniperSwitchSimForm Then
                CType(frm, JuniperSwitchSimForm).procto_takecontrol()
            End If
        Next
    End Sub
End Class

Partial Module modsim
    ''' <summary>
    ''' Default lab: the three switches of jdef_switchsim with the first device selected, as the
    ''' console simulator's Load sets it up.
    ''' </summary>
    Friend Sub procto_loaddefaultlab()
        Dim i As Integer

        net_des = "The default lab consists of 3 switches SW1, SW2, and SW3 with console terminals attached.The physical configuration is as shown in the diagram."
        ndgmpath = gstrpath & "\jdef_switchsim.jpg"
        strjfilepath = gstrpath & "\jdef_switchsim.tbl"

        Call procto_copydeftotempandpermanent()
        Call procto_loaddevnametableswith_defvalue()
        Call delete_table_entry()

        'reset test command in file
        i = FreeFile()
        FileOpen(i, gstrpath & "\config_stmt.txt", OpenMode.Output)
        FileClose(i)

        Call user_devicenames_find()
        ReDim Preserve gstrVLinkPair(0)

        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)
        Call fetch_devicedet()
    End Sub
End Module
