''' <summary>
''' Holds the program-wide constants and shared variables, such as the home directory, outlet
''' details and FTP connection values, plus a busy-wait delay that keeps the window responsive by
''' pumping messages.
''' </summary>
Module Publics
    Public Const productname As String = "CalsaVex Link"
    ''' <summary>
    ''' Starts at the default local folder; get_settings replaces it with the path named in link.txt
    ''' when that path exists.
    ''' </summary>
    Public HomeDir As String = "C:\Stocks8"
    Public Const defhomedir As String = "C:\Stocks8"
    Public audit_trail_file As String = "\calsavex_ftp.log"
    Public ftpsettingsfile As String = "C:\Stocks8\ftp_server_settings.txt"
    Public notsent_filename As String
    Public OutletName As String = ""
    Public doing_food As Boolean = False
    Public hh_prefix As String = "hh"
    Public logged_in As Boolean
    Public OutletID As Integer
    Public FTP_Address As String
    Public FTP_Port As String
    Public FTP_Username As String
    Public FTP_Password As String
    Public FTP_StartFolder As String
    Public FTP_Connected As Boolean
    Public F_or_L_Folder As String
    Public settings_changed As Boolean = False

    '===================================================================================
    ' Max number of hand-held points allowed (matches to highest hh_point in sm_spu table)
    Public Const Z_Max_HH_Number As Short = 50
    '==================================================================================
    ' Max number of bars in the graph reports
    Public Const Z_Max_Bars As Short = 30
    '===================================================================================
    Public Sub delay_old(ByRef n As Integer)
        Dim j As Integer
        '10000=~one second
        'n=Time in seconds
        For j = 1 To 10000 * n Step 1
            System.Windows.Forms.Application.DoEvents()
        Next j
    End Sub


End Module
