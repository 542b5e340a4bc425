' Holds program-wide variables that other modules share. initialise_publics resets the two flags
' to 0 and sets the audit file name that add_to_audit_trail appends to HomeDir, so it must run
' before any audit entry is written.
Partial Module Publics
    Public LogFile(,) As String
    Public Rowlength As Short

    Public cancelled_by_user As Short
    Public OutletFileCreated As Short


    Public OutletStr1 As String
    Public OutletStr2 As String
    Public Fulloutletname As String
    Public warninggiven As Short
    Public doing_bev As Short
    Public doing_wine As Short
    Public Thisdoitall As String
    Public Lookaheaddate As Date


    Public retrospect As Short
    Public bypass_establishment_check As Short

    Public location As String
    Public locationdesc As String

    Public FF_FTP_CLL_Order_File As String

    Public HH_File_To_Send As String

    Public Env As String
    Public EnvVarEi As String

    Public Sub initialise_publics()


        retrospect = 0
        bypass_establishment_check = 0

        audit_trail_file = "audit.txt"

    End Sub
End Module
