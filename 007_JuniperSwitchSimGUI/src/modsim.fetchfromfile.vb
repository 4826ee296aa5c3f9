' Loads lab setup data from a database table and text files into module-level state. Device names
' come from the dev_names table over the shared Connection, and the first row seeds system_device
' and user_device. Lab paths are looked up by lab_name in loadlabs.txt. Companion .tbl and .jpg
' paths are made by swapping a file name's last extension, and an exported configuration is copied
' into four working files.
Imports System.Data.OleDb

Partial Module modsim


    Sub fetch_devicenames()
        Dim i As Integer
        ' Blanks every row first so names left from an earlier, longer list do not survive a
        ' shorter one.
        For i = 0 To UBound(user_System_devices_map)
            user_System_devices_map(i, 0) = ""
            user_System_devices_map(i, 1) = ""
        Next

        Dim comm As OleDbCommand
        Dim dr As OleDbDataReader

        comm = New OleDbCommand("select * from dev_names", Connection)
        dr = comm.ExecuteReader()

        i = 0
        While dr.Read()
            ' Column 1 fills both the system and user name, so the two start out identical.
            user_System_devices_map(i, 0) = dr.Item(1)
            user_System_devices_map(i, 1) = dr.Item(1)
            i = i + 1
        End While
        dr.Close()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)

    End Sub
    Private Function fetch_labpath_fromfile() As String
        Dim str As String
        Dim retstr() As String
        Dim FI As Integer
        Dim my_labpath As String

        FI = FreeFile()
        my_labpath = ""
        FileOpen(FI, gstrpath + "\loadlabs.txt", OpenMode.Input)
        Do While Not EOF(FI)
            str = LineInput(FI)
            ' A blank line ends the search with "", even if the wanted lab appears after it.
            If Trim(str) = "" Then
                my_labpath = ""
                fetch_labpath_fromfile = my_labpath
                FileClose(FI)
                Exit Function
            End If
            retstr = Split(str, "=")
            retstr(0) = Trim(retstr(0))
            retstr(1) = Trim(retstr(1))
            If retstr(0) = "labname" Then
                If retstr(1) = lab_name Then
                    ' The path comes from the line right after the matching labname line, e.g.
                    ' "labname = lab1" then "path = D:\lab1" gives "D:\lab1".
                    str = LineInput(FI)
                    retstr = Split(str, "=")
                    my_labpath = Trim(retstr(1))
                    Exit Do
                End If
            End If
        Loop
        FileClose(FI)
        fetch_labpath_fromfile = my_labpath
    End Function

    Public Function fetch_tableentriesfrom_file(ByVal strfname As String) As String
        Dim ind As Integer
        Dim str1, str2 As String

        ind = InStrRev(strfname, "\")
        str1 = Microsoft.VisualBasic.Left(strfname, ind)
        str2 = Microsoft.VisualBasic.Right(strfname, Len(strfname) - ind)
        Dim retstr() As String

        Dim i As Integer
        retstr = Split(strfname, ".")

        ' Rejoins every dot-separated part but the last, so "C:\labs\r1.cfg" gives
        ' "C:\labs\r1.tbl"; a name with no dot just gets ".tbl" appended.
        str2 = retstr(0)
        For i = 1 To UBound(retstr) - 1
            str2 = str2 + "." + retstr(i)
        Next
        str2 = str2 + "."


        str2 = str2 + "tbl"
        fetch_tableentriesfrom_file = str2
        strjfilepath = str2
    End Function
    Public Sub fetch_netdgmpath_fromfile(ByVal strfname As String)
        Dim ind As Integer
        Dim str1, str2, str5 As String

        ind = InStrRev(strfname, "\")
        str1 = Microsoft.VisualBasic.Left(strfname, ind)
        str2 = Microsoft.VisualBasic.Right(strfname, Len(strfname) - ind)
        Dim retstr() As String

        Dim i As Integer
        ' Only the file name part is split, and the directory str1 is put back in front, so
        ' "C:\labs\r1.cfg" gives "C:\labs\r1.jpg".
        retstr = Split(str2, ".")

        str5 = retstr(0)
        For i = 1 To UBound(retstr) - 1
            str5 = str5 + "." + retstr(i)
        Next
        str5 = str5 + "."


        str5 = str5 + "jpg"
        ndgmpath = str1 + str5
    End Sub
    Private Sub readfrom_exportedfile(ByVal strfname As String)
        Dim str As String
        Dim FI, F1, FI1, FI2 As Integer

        str = ""
        FI = FreeFile()
        FileOpen(FI, strfname, OpenMode.Input)

        ' FreeFile returns the lowest unused number, so each file must be opened before the next
        ' call or two handles would get the same number.
        F1 = FreeFile()
        FileOpen(F1, App_path() + "\jconfig_pmt.jcf", OpenMode.Output)

        FI1 = FreeFile()
        FileOpen(FI1, App_path() + "\jconfig_tmp.jcf", OpenMode.Output)

        FI2 = FreeFile()
        FileOpen(FI2, App_path() + "\jconfig_tmp1.jcf", OpenMode.Output)

        'This file is used to contain the lab configuration before it is modified 
        Dim FI3 As Integer
        FI3 = FreeFile()
        FileOpen(FI3, App_path() + "\jconfig_def.jcf", OpenMode.Output)

        ' Output mode emptied all four copies, so afterwards each holds exactly the exported
        ' file's lines.
        Do While Not EOF(FI)
            str = LineInput(FI)
            PrintLine(F1, str)
            PrintLine(FI1, str)
            PrintLine(FI2, str)
            PrintLine(FI3, str)
        Loop
        FileClose(FI)
        FileClose(F1)
        FileClose(FI1)
        FileClose(FI2)
        FileClose(FI3)

    End Sub

End Module
