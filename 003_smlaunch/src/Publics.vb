''' <summary>
''' Holds the launcher's shared constants and global state. The integer constants are indexes into
''' the parallel arrays programs, prog_names and prog_titles, which give each program's file,
''' display name and title. Fixed paths point at the version file, the update folder and the helper
''' executables.
''' </summary>
Module Publics 'all public variables and constants
    ''' <summary>
    ''' Each index constant selects the same position in all three arrays, e.g. gtprog = 8 picks
    ''' "\Group_Tools.accde", "Group Tools" and "Group Tools".
    ''' </summary>
    Public Const smprog As Integer = 0
    Public Const arprog As Integer = 1
    Public Const grprog As Integer = 2
    Public Const rlprog As Integer = 3
    Public Const rdprog As Integer = 4
    Public Const cdprog As Integer = 5
    Public Const cuprog As Integer = 6
    Public Const mbtprog As Integer = 7
    Public Const gtprog As Integer = 8
    Public Const gpprog As Integer = 9
    Public Const tvprog As Integer = 10
    Public Const defhomedir As String = "C:\Stocks8"
    Public Const CR As String = vbCrLf


    Public accessprogram As String
    Public Button_Hit_Time As Date
    Public Const SW_RESTORE = 9          ' restore/set window size
    Public Const SW_MAXIMIZE = 3         ' maximize window

    ''' <summary>
    ''' These paths are written out in full rather than built from defhomedir.
    ''' </summary>
    Public Const ftp_auth_program As String = "C:\Stocks8\ftp_authorise.exe"
    Public Const ftp_status_file As String = "C:\Stocks8\ftp_status.txt"
    Public Const SMVersionFile As String = "C:\Stocks8\smversion.ini"
    Public Const SMUpdateFolder As String = "C:\Stocks8\sm_update"
    Public MajorVersion As String
    Public MinorVersion As String
    Public BitVersion As String
    Public OfficeVersion As Short

    Public Const replaceLauncherBatchFile As String = "C:\Stocks8\replaunch.bat"

    ''' <summary>
    ''' Entries start with a backslash so they can be appended to a folder path.
    ''' </summary>
    Public programs() As String = {"\Stock_Manager.accde", "\Additional_Reports.accde", "\Group_Reports.accde",
                                    "\Remote_Links.accde", "\Report_Distributor.accdb", "\Compact.accdb", "\Compare_Update.accde",
                                   "\MultiBar_Tools.accde", "\Group_Tools.accde", "\Group_Product_Reports.accde", "\rustdesk.exe"}
    ''' <summary>
    ''' Holds 12 entries, one more than programs, with entries 10 and 11 both "Remote Support".
    ''' </summary>
    Public prog_names() As String = {"StockManager", "Additional Reports", "Group Reports", "Remote Links",
                                     "Report Distributor", "Compact Databases", "Compare & Update",
                                     "Multibar Tools", "Group Tools", "Group Product Reports", "Remote Support", "Remote Support"}
    Public prog_titles() As String = {"StockManager", "Additional Reports", "Group Reports", "Remote Links",
                                     "Reports Distributor", "Database Compactor", "Compare and Update",
                                     "Multi-Bar Tools", "Group Tools", "Group Product Reports", "Remote Support", "Remote Support"}
    ''' <summary>
    ''' Declares 21 elements, indexes 0 to 20, which start as Nothing.
    ''' </summary>
    Public prog_paths(20) As String
End Module
