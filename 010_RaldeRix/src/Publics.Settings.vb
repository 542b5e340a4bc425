''' <summary>
''' Holds the shared state of the link program: the home folder and outlet details, the current FTP
''' connection settings, fixed values for the hosted server, status-bar texts, and flags for busy,
''' login and session errors. HomeDir starts at defhomedir, and get_settings may later repoint it to
''' a network folder.
''' </summary>
Module Publics
    Public Const defhomedir = "C:\Stocks8"
    Public Const productname As String = "CalsaVex Link"
    Public HomeDir As String = defhomedir
    Public OutletName As String = ""
    Public logged_in As Boolean
    ''' <summary>
    ''' Built from defhomedir rather than HomeDir, so this path stays under C:\Stocks8 even after
    ''' HomeDir is changed.
    ''' </summary>
    Public ftpsettingsfile As String = defhomedir & "\ftp_server_settings.txt"
    ''' <summary>
    ''' Holds only a file name with a leading backslash, with no folder in front of it.
    ''' </summary>
    Public audit_trail_file As String = "\calsavex_ftp.log"

    Public FTP_Address As String
    ''' <summary>
    ''' The port is held as text, while WelvenexPort is an Integer, so copying one into the other
    ''' needs a conversion.
    ''' </summary>
    Public FTP_Port As String
    Public FTP_Username As String
    Public FTP_Password As String
    Public FTP_StartFolder As String
    Public FTP_FingerPrint As String
    Public FTP_PassiveMode As Boolean
    Public FTP_Connected As Boolean
    Public FTP_Servername As String

    Public Const WelvenexServerName As String = "Welvenex Hosted"
    ''' <summary>
    ''' These constants give a complete fixed server profile that can be copied into the FTP_ fields
    ''' above.
    ''' </summary>
    Public Const WelvenexAddress As String = "sftp.example"
    Public Const WelvenexPort As Integer = 22
    Public Const WelvenexUsername As String = "<FTP_USERNAME>"
    Public Const WelvenexPassword As String = "<FTP_PASSWORD>"
    Public Const WelvenexFingerprint As String = "<SSH_HOST_KEY_FINGERPRINT>"
    Public Const WelvenexPassiveMode As Boolean = False

    Public Const checkingStatus = "Checking server..."
    Public Const retrievingStatus = "Retrieving data..."
    Public Const sendingStatus = "Sending data..."
    Public Const readyStatus = "Ready"
    Public Const deletingStatus = "Deleting data..."
    Public Const notConnectedStatus = "Not connected"
    Public Const failedStatus = "Operation failed"

    Public OutletID As Integer
    Public F_or_L_Folder As String
    Public doing_food As Boolean = False
    Public notsent_filename As String
    Public hh_prefix As String = "hh"
    Public settings_changed As Boolean = False
    Public busy As Boolean = False
    Public loginRequired As Boolean = False
    Public sessionError As Boolean = False

    Public Const Z_Max_Bars As Short = 30
    Public Const Z_Max_HH_Number As Short = 50
    Public Const retries As Integer = 3

    ''' <summary>
    ''' Waits by spinning 10000 * n times through DoEvents, so the pause depends on machine speed
    ''' rather than clock time. For example, n = 3 gives 30000 passes. An n above 214748 overflows
    ''' the Integer product.
    ''' </summary>
    Public Sub delay_old(ByRef n As Integer)
        Dim i As Integer, j As Integer
        j = 10000 * n
        For i = 1 To j
            Application.DoEvents()
        Next
    End Sub
End Module
