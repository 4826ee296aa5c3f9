' Looks up the product code stored for "SwitchSim" and passes it, with the application path and
' install drive letter, to a validity check. The check either opens the main simulator form or
' exits the application.
Imports clsRegMain
Imports System.Data.OleDb

Public Class frmmain
    Private Sub procto_calldll()
        

        Dim L_sPath As String
        Dim L_sPCCode As String


        L_sPath = App_path()

        Dim L_sProduct As String = "SwitchSim"


        Dim cmd As New OleDbCommand("select Product_Code from CodeInfo where Product_Name=?", con)
        cmd.Parameters.AddWithValue("?", L_sProduct)
        Dim dtr As OleDbDataReader
        dtr = cmd.ExecuteReader()
        dtr.Read()

        L_sPCCode = dtr(0)


        Dim objr As New clsRegMain.clsReg
        Dim L_bMainvalid As Boolean
        Dim installationdrive As String
        installationdrive = My.Application.Info.DirectoryPath
        ' Keeps only the first character of the executable's directory, so "C:\Sim" gives "C".
        installationdrive = installationdrive.Substring(0, 1)

        L_bMainvalid = objr.IsMainValid(L_sPCCode, L_sPath, installationdrive)


        If L_bMainvalid = True Then


            Dim L_frm As New frmciscojunosmain
            L_frm.Show()
            Me.Dispose(False)

        Else

            Application.Exit()

        End If


        dtr.Close()

    End Sub

    Private Sub frmmain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This runs before procto_calldll, whose query reads through con.
        procto_accdatabase()

        procto_calldll()


    End Sub

End Class
