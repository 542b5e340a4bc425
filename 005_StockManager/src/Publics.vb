''' <summary>
''' Holds shared connection settings, paths and state that Main_Load fills from the command line and
''' that Main's login and transfer routines read; Login sets logged_in.
''' </summary>
Module Publics
    Public Const productname As String = "Remote Links FTP Transfers"

    Public logged_in As Boolean
    Public Const defhomedir As String = "C:\Stocks8"
    Public FTP_Address As String, FTP_Port As String, FTP_Username As String, FTP_Password As String, FTP_FingerPrint As String
    Public FTP_Connected As Boolean
    Public FTP_PassiveMode As Boolean
    Public PC_path_name As String
    Public PC_file_name As String
    Public Const retries As Integer = 3
    Public home_path_server As String
End Module
