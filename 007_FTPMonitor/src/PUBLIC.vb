' Holds application-wide globals: FTP connection settings, outlet details, fixed paths and the
' home folder, plus a handheld record structure. HomeDir is shared state, set by get_settings and
' edited through the Options form.
Option Strict Off
Option Explicit On

Public Structure FTPHandheldInfo
	Dim id As Integer
	Dim updateDate As Date
	Dim counted As Boolean
End Structure
Module Publics
	Public notsent_filename As String
    Public Const defhomedir As String = "C:\Stocks8"
    Public Const productname As String = "CalsaVex Link"
	Public Const Z_Max_Bars As Short = 30
	Public logged_in As Boolean
    Public FTP_Address As String
    Public FTP_Port As String
    Public FTP_Username As String
    Public FTP_Password As String
    Public FTP_StartFolder As String
    Public FTP_Connected As Boolean
    Public ftpsettingsfile As String = "C:\Stocks8\ftp_server_settings.txt"
    ''' <summary>
    ''' The leading backslash lets it be joined straight onto a folder, giving
    ''' C:\Stocks8\calsavex_liquor.log.
    ''' </summary>
    Public audit_trail_file As String = "\calsavex_liquor.log"
    Public FTP_Servername As String
    Public OutletName As String
    Public OutletID As Integer
    Public F_or_L_Folder As String
    Public doing_food As Boolean = False
    Public hh_prefix As String = "hh"
    Public HomeDir As String

	''' <summary>
	''' Waits by pumping the message loop 10000 × n times, so the length of the pause depends on
	''' machine speed; an n of zero or less returns at once.
	''' </summary>
	Public Sub delay_old(ByRef n As Integer)
		Dim d As Integer
		For d = 1 To 10000 * n
			System.Windows.Forms.Application.DoEvents()
		Next d
	End Sub

End Module
