''' <summary>
''' Entry class the main program creates to open the console simulator and to hand it a lab.
''' </summary>
Public Class clsjuniperswitchsim

    ''' <summary>
    ''' The folder holding junos_switchsim.mdb and the data files, with no trailing separator.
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
    ''' Opens the database and shows the console window beside the main window (not modal).
    ''' </summary>
    Public Sub callingmainform()
        procto_accdatabase()
        Dim frmsim As New frmswitchsim
        frmsim.Show()
    End Sub

    ''' <summary>
    ''' Loads a lab into the console, also when the console was opened by another instance.
    ''' The open console shows the lab when it is activated.
    ''' </summary>
    Public Sub loadthelab(ByVal lab_path As String, ByVal strlabname As String)
        If con Is Nothing OrElse con.State <> ConnectionState.Open Then
            procto_accdatabase()
        End If
        procto_loadlab(lab_path, strlabname)
        cmd_banner = ""
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is frmswitchsim Then
                frm.Activate()
            End If
        Next
    End Sub

End Class
