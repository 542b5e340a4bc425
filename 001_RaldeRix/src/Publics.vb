' Holds application-wide state shared by other modules: home directories, outlet identity, device
' paths, log and unsent-file names, and limits on handheld and bar counts.
Option Strict Off
Option Explicit On

Imports OpenNETCF.Desktop.Communication 

Module Publics

    Public HomeDir As String
    Public Const defhomedir = "C:\Stocks8"

    Public OutletName As String
    Public OutletID As Integer

    Public Const productname As String = "Mate Link"

    Public audit_trail_file As String = "\calsavex_liquor.log"

    Public home_path As String

    Public doing_food As Boolean

    Public hh_prefix As String

    Public Const Z_Max_HH_Number As Short = 50
    Public Z_Max_Bars As Short = 30

    Public notsent_filename As String
End Module
