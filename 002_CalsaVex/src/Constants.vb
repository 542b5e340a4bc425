''' <summary>
''' Holds the program's fixed values: the name, version and about strings, and the install root
''' path, which is "\liquor" under every compile target. It also sets capacity limits for products,
''' bars, locations and outlets, and field-length limits. Z_Max_Bars also bounds the flag-clearing
''' loop in the config reader. The "Not Used" placeholder text and single-letter codes for the auto,
''' system and user backup kinds are defined here too.
''' </summary>
Module Constants
    Public Const ProductName As String = "CalsaVex"
    Public Const VersionNumber As String = "11.1b"
    Public Const AboutString As String = "About "
    Public Const CheckStringText As String = "abcdefghij1234567890"
    Public Const CopyRightMsg As String = "Copyright 2014-2022"
    Public Const WelvenexTech As String = "Welvenex Technology Ltd."
#If PocketPC Then
    Public Const home_path As String = "\liquor"
#ElseIf WindowsCE Then
    Public Const home_path As String = "\liquor"
#Else
    Public Const home_path As String = "\liquor"
#End If
    Public Const Z_Max_Products As Integer = 20000
    Public Const Z_Max_Bars As Integer = 30
    Public Const Z_Max_Locations As Integer = 100
    Public Const Z_Max_Outlets As Integer = 51
    Public Const Z_Max_Prod_Code As Integer = 5
    Public Const Z_Max_Prod_Desc As Integer = 50
    Public Const Z_Max_Size_Desc As Integer = 6
    Public Const Z_Max_Location_Name As Integer = 30
    Public Const Z_Max_Factor As Integer = 100
    Public Const Z_Max_Count As Integer = 99999
    Public Const not_used As String = "Not Used"

    'Generic backup types
    Public Const AUTO_BACKUP As String = "A"
    Public Const SYSTEM_BACKUP As String = "S"
    Public Const USER_BACKUP As String = "U"

End Module
