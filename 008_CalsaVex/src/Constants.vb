Module Constants
	' Version info
	Public Const ProductName As String = "CalsaVex Food"
	Public Const VersionNumber As String = "11.1b"
	Public Const AboutString As String = "About "
	
	Public Const CheckStringText As String = "abcdefghij1234567890"
	' Welvenex specific constants
	Public Const CopyRightMsg As String = "Copyright 2014-22"
	Public Const WelvenexTech As String = "Welvenex Technology Ltd."
	
	Public Const home_path As String = "\food"
	
	' File Array Constants
	Public Const Z_Max_Products As Integer = 20000
	Public Const Z_Max_Bars As Integer = 30 ' Officer, Wardroom and 3 Chiefs etc. etc.
	''' <summary>
	''' LocationCounts is cleared up to index 101 in Read_Config_File, so it must hold at least this
	''' many locations plus two.
	''' </summary>
	Public Const Z_Max_Locations As Integer = 100
	Public Const Z_Max_Outlets As Integer = 30
	
	Public Const Z_Max_Prod_Code As Integer = 5 ' up to 5 characters
	Public Const Z_Max_Prod_Desc As Integer = 50 ' 50 characters in description
	Public Const Z_Max_Size_Desc As Integer = 6
	Public Const Z_Max_Location_Name As Integer = 30
	Public Const Z_Max_Food_Size_Desc As Integer = 20 ' For stand pouring and containers
	
	' Battery levels for warning and emergency
	Public Const warning_battery_level As Integer = 98
	Public Const emergency_battery_level As Integer = 20
	
	' Receipt print header and footer constants
	Public Const print_header1 As String = ""
	Public Const print_header2 As String = ""
	Public Const print_header3 As String = ""
	
	Public Const print_footer1 As String = ""
	Public Const print_footer2 As String = ""
	Public Const print_footer3 As String = ""
	
	' Z_Max_Count is 99999
	Public Const Z_Max_Count As Integer = 99999
	Public Const Z_Max_Factor As Integer = 100

    '4.7.2
    Public Const not_used As String = "Not Used"
    ' Backup file type
    ' 11.1 A - added for backups after AUTO backups after copying to PC has been done
    Public Const AUTO_BACKUP As String = "A"
    Public Const SYSTEM_BACKUP As String = "S"
    Public Const USER_BACKUP As String = "U"
End Module
