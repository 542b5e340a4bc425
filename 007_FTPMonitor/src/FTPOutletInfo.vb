Public Structure FTPOutletInfo
    Public id As Integer '< The id of the outlet
    Public name As String '< the name of the outlet
    Public sentDate As Date '<the date and time it was synched'

    ''' <summary>
    ''' Created on first read so callers never get Nothing. Copies of the structure taken before
    ''' that read each build their own list.
    ''' </summary>
    Public ReadOnly Property hhInfo() As List(Of FTPHandheldInfo)
        '<The active handhelds at the time of the sync. This is only really here to store the info
        'We shouldn't actually be using the hh info from this object really.
        Get
            If _hhInfo Is Nothing Then
                _hhInfo = New List(Of FTPHandheldInfo)
            End If
            Return _hhInfo
        End Get
    End Property

    Private _hhInfo As List(Of FTPHandheldInfo)

End Structure
