''' <summary>
''' Entry point of the GUI simulator for the main program: set getdatabase_path, then call
''' callingmainform, and loadthelab for a GUI lab.
''' </summary>
Public Class clsciscoswitchgui

    ''' <summary>
    ''' The folder of the database, the labs and user_guiconf.
    ''' </summary>
    Public WriteOnly Property getdatabase_path() As String
        Set(ByVal value As String)
            gstrpath = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the database, loads the default network and shows the simulator window.
    ''' </summary>
    Public Sub callingmainform()
        procto_accdatabase()
        procto_loadlab("\def_switchsim.exp", "")
        Dim frmmain As New CiscoSwitchSimForm
        frmmain.Show()
    End Sub

    ''' <summary>
    ''' Loads a GUI lab handed over by the lab manual; lab_path starts with "\" below gstrpath.
    ''' </summary>
    Public Sub loadthelab(ByVal lab_path As String, ByVal labname As String)
        procto_loadlab(lab_path, labname)
    End Sub
End Class
