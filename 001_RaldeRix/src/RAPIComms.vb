' Wraps an OpenNETCF RAPI link to a handheld device. RapiConnect must run first, because it
' creates the shared m_rapi object that the other routines call. The copy, delete, existence and
' directory helpers show errors in a message box and return a Boolean. RapiTidyData clears outlet
' folders under home_path, and RapiSynchTime sets the device clock by running cmd commands on the
' device. Progress is reported through Main_Renamed.update_status.
Option Strict On
Option Explicit On

Imports System.IO
Imports OpenNETCF.Desktop.Communication 

Module RAPIComms
    ''' <summary>
    ''' Shared connection object, Nothing until RapiConnect runs, so RapiIsConnected checks for
    ''' Nothing before using it.
    ''' </summary>
    Public m_rapi As RAPI
    Public m_activeSync As ActiveSync

    Public Function RapiConnect() As Boolean
        ' A new RAPI object is created on each call and replaces any earlier one.
        m_rapi = New RAPI
        If m_rapi.DevicePresent = False Then
            Main_Renamed.update_status("No device found")
            RapiConnect = False
        Else
            ' Connects only when not already connected, so the result shows whether the link
            ' actually came up.
            If m_rapi.Connected = False Then
                m_rapi.Connect()
            End If
            RapiConnect = m_rapi.Connected
        End If
    End Function

    Public Function RAPICopyCEFileToPC(ByVal CESourceFile As String, ByVal PCDestFile As String) As Boolean
        ' Any library error jumps to Err, which shows its text and returns False. The library call
        ' takes the PC path first, the reverse of this function's argument order.
        On Error GoTo Err
        ' copy the file from the handheld to the PC
        m_rapi.CopyFileFromDevice(PCDestFile, CESourceFile)

        RAPICopyCEFileToPC = True

        Exit Function
Err:
        MsgBox(Err.Description)
        RAPICopyCEFileToPC = False
        Exit Function
    End Function

    Public Function RAPICopyPCFileToCE(ByVal PCSourceFile As String, ByVal CEDestFile As String) As Boolean
        ' Errors are handled as in RAPICopyCEFileToPC, and here the PC source path also comes
        ' first in the library call.
        On Error GoTo Err
        ' copy the file from the PC to the handheld
        m_rapi.CopyFileToDevice(PCSourceFile, CEDestFile)

        RAPICopyPCFileToCE = True

        Exit Function
Err:
        MsgBox(Err.Description)
        RAPICopyPCFileToCE = False
        Exit Function
    End Function

    Public Sub RapiDisconnect()
        If m_rapi.Connected Then
            m_rapi.Disconnect()
        End If
    End Sub

    Public Function RapiIsConnected() As Boolean
        On Error GoTo Err
        ' Avoids touching m_rapi before RapiConnect has created it.
        If m_rapi Is Nothing Then
            RapiIsConnected = False
        Else
            RapiIsConnected = m_rapi.Connected
        End If

        Exit Function
Err:
        MsgBox(Err.Description)
        ' After showing the error, execution continues with the next statement, so the result
        ' keeps its default of False.
        Resume Next
    End Function

    Public Function RapiDeleteFile(ByVal FileName As String) As Boolean
        ' Starts as True, so a file that is already absent counts as deleted; only a file still
        ' present after the delete returns False.
        RapiDeleteFile = True
        On Error GoTo Err
        If m_rapi.DeviceFileExists(FileName) Then
            m_rapi.DeleteDeviceFile(FileName)
            If m_rapi.DeviceFileExists(FileName) Then
                RapiDeleteFile = False
            Else
                RapiDeleteFile = True
            End If
        End If

        Exit Function
Err:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Public Function RapiTidyData() As Boolean
        Dim dir_list As FileList
        RapiTidyData = True
        On Error GoTo Err

        ' Lists entries directly under home_path, and each name starting with OUT, in any case, is
        ' removed recursively as an outlet folder.
        dir_list = m_rapi.EnumFiles(home_path & "*")

        Dim my_elem As FileInformation
        Dim my_elem2 As FileInformation
        Dim my_elem3 As FileInformation

        Main_Renamed.update_status("Deleting data from " & home_path & " ...")
        For Each my_elem In dir_list 'determine type

            If UCase(Left(my_elem.FileName, 3)) = "OUT" Then
                m_rapi.RemoveDeviceDirectory(home_path & my_elem.FileName, True)
                ' Replace is case-sensitive here, so a name like out3 is shown as Outlet 3, while
                ' an uppercase OUT3 is shown unchanged.
                Main_Renamed.update_status(Replace(my_elem.FileName, "out", "Outlet "))
            End If
        Next

        ' The same sweep is repeated under \Backup plus home_path, and then in its backups
        ' subfolder.
        dir_list = m_rapi.EnumFiles("\Backup" & home_path & "*")
        Main_Renamed.update_status("Deleting data from \Backup" & home_path & " ...")
        For Each my_elem2 In dir_list
            ' delete files on the device
            If UCase(Left(my_elem2.FileName, 3)) = "OUT" Then
                m_rapi.RemoveDeviceDirectory("\Backup" & home_path & my_elem2.FileName, True)
                Main_Renamed.update_status(Replace(my_elem2.FileName, "out", "Outlet "))
            End If
        Next


        dir_list = m_rapi.EnumFiles("\Backup" & home_path & "backups\*")
        Main_Renamed.update_status("Deleting data from \Backup" & home_path & "backups ...")
        For Each my_elem3 In dir_list
            ' delete files on the device
            If UCase(Left(my_elem3.FileName, 3)) = "OUT" Then
                m_rapi.RemoveDeviceDirectory("\Backup" & home_path & "backups\" & my_elem3.FileName, True)
                Main_Renamed.update_status(Replace(my_elem3.FileName, "out", "Outlet "))
            End If
        Next

        Exit Function
Err:
        MsgBox(Err.Description)
        ' Resume Next keeps the sweep going after a failed listing or removal, and the function
        ' still returns True.
        Resume Next
    End Function

    Public Function RapiFileExists(ByVal FileName As String) As Boolean
        On Error GoTo Err
        If m_rapi.DeviceFileExists(FileName) Then
            RapiFileExists = True
        Else
            RapiFileExists = False
        End If

        Exit Function
Err:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Public Function RapiCreateDirectory(ByVal PathName As String) As Boolean
        On Error GoTo Err
        m_rapi.CreateDeviceDirectory(PathName)

        RapiCreateDirectory = True

        Exit Function
Err:
        MsgBox(Err.Description)
        RapiCreateDirectory = False

        Exit Function
    End Function

    Public Function RapiFreeSpace(ByVal PathName As String, ByRef myfree As Integer) As Integer

        Return Nothing

    End Function

    Public Function RapiSynchTime() As Boolean

        Main_Renamed.update_status("Synchronising device clock")

        On Error GoTo Err

        If m_rapi.Connected Then

            ' First tries the date as day-month-year; the check below finds out whether the device
            ' accepted that order.
            m_rapi.CreateProcess("cmd", "/c date " & DateTime.Now.ToString("dd-MM-yyyy"))
            m_rapi.CreateProcess("cmd", "/c time " & DateTime.Now.ToString("HH:mm:ss"))

            ' Waits for the commands to finish, then recreates an empty file whose last-access
            ' time reveals the date the device now holds.
            System.Threading.Thread.Sleep(1000)
            If m_rapi.DeviceFileExists("\EmptyFile.txt") Then
                m_rapi.DeleteDeviceFile("\EmptyFile.txt")
            End If
            m_rapi.CreateProcess("cmd", "/c type NUL > \EmptyFile.txt")


            System.Threading.Thread.Sleep(1000)
            Dim file_date As Date
            file_date = m_rapi.GetDeviceFileTime("\EmptyFile.txt", RAPI.RAPIFileTime.LastAccessTime)

            m_rapi.DeleteDeviceFile("\EmptyFile.txt")

            ' A matching date means the first format worked, so the function returns True.
            ' Otherwise the date is sent again as month-day-year and the function returns False.
            ' For example, 03-04 meant as the 3rd of April but read month-first lands on March 4,
            ' so the check fails and the second format is sent.
            If file_date.Day = Now.Day And _
                file_date.Month = Now.Month And _
                 file_date.Year = Now.Year Then
                RapiSynchTime = True
                Exit Function
            Else
                m_rapi.CreateProcess("cmd", "/c date " & DateTime.Now.ToString("MM-dd-yyyy"))
                m_rapi.CreateProcess("cmd", "/c time " & DateTime.Now.ToString("HH:mm:ss"))
            End If
        End If
        Exit Function
Err:

        Main_Renamed.update_status("Synchronise clock failed")
        ' Errors go to the status line and are skipped, so later steps still run. If the device is
        ' not connected, nothing is sent and the function returns False.
        Resume Next
    End Function

End Module
