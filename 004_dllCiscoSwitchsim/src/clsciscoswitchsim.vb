''' <summary>
''' Entry class the main program creates to open the console simulator and to hand it a lab.
''' </summary>
Public Class clsciscoswitchsim

    ''' <summary>
    ''' The folder holding switch_simulator_db.mdb and the data files, with no trailing separator.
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
    ''' Opens the database, loads the default network and shows the console window beside the
    ''' main window (not modal).
    ''' </summary>
    Public Sub callingmainform()
        procto_accdatabase()
        procto_loadlab("\def_switchsim.exp", "")
        Dim frmcon As New frmconsole
        frmcon.Show()
    End Sub

    ''' <summary>
    ''' Loads a lab, also when the console was opened by another instance: an open console then
    ''' starts again on the lab's network.
    ''' </summary>
    Public Sub loadthelab(ByVal lab_path As String, ByVal strlabname As String)
        procto_loadlab(lab_path, strlabname)
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is frmconsole Then
                CType(frm, frmconsole).proctostart_console()
            End If
        Next
    End Sub

End Class
