''' <summary>
''' The authorisation program's own globals; the version globals, programs() and the Stocks8 paths
''' are smlaunch's Publics (003), compiled in with this part.
''' </summary>
Partial Module Publics
    Public ftp_session As WinSCP.Session
    Public audit_trail_file As String
    Public local_licence_file As String
    Public lt_auth_file As String
    Public HomeDir As String = defhomedir
End Module
