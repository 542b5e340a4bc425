''' <summary>
''' Chooses which numbered authorisation file under HomeDir\hhprogs becomes the active hh_auth.txt
''' for a download. get_auths scans numbers 1 to 50 and reports the lowest and highest found plus a
''' comma list of them. copy_hhauth_file uses that list to take unit 1 directly or to prompt the
''' user, then copies the chosen file over hh_auth.txt. It returns -1 after a copy and 0 otherwise,
''' with hh_num holding the chosen number or staying empty.
''' </summary>
Module Auth

    Public Function copy_hhauth_file(ByRef hh_num As String) As Short

        On Error GoTo nogo

        Dim max_num As Short
        Dim first_num As Short
        Dim num_input As String
        Dim num_text As String


        copy_hhauth_file = 0
        hh_num = ""
        num_input = ""

        ' get_auths fills max_num, num_text and first_num through its ByRef parameters.
        If get_auths(max_num, num_text, first_num) Then
            'auth files present
            If max_num = 1 Then
                hh_num = CStr(1)
            Else
                'InputBox returns a null string if Cancel is clicked
                Do While num_input = ""
                    ' The prompt lists the available numbers and offers the lowest one as the
                    ' default answer.
                    num_input = CStr(InputBox("Type the number of the Unit for download" & vbCr & vbCr & num_text, "Download Programs", CStr(first_num)))
                    If num_input = "" Then
                        MsgBox("Download cancelled")
                        ' Setting "a" ends the loop while hh_num stays empty, so nothing is
                        ' copied.
                        num_input = "a"
                    ElseIf Not IsNumeric(num_input) Or Len(num_input) > 2 Or Val(num_input) < 1 Or Val(num_input) > 50 Then
                        MsgBox("You must input a whole number between 1 and " & 50)
                        num_input = ""
                    ElseIf Not file_exists(HomeDir & "\hhprogs\hh_auth" & num_input & ".txt") Then
                        MsgBox("Authorisation file not found for CalsaVex " & num_input)
                    Else
                        hh_num = num_input
                        num_input = "a" 'exit loop
                    End If
                Loop
            End If
            If hh_num <> "" Then
                ' This overwrites any existing hh_auth.txt with the chosen unit's file.
                FileCopy(HomeDir & "\hhprogs\hh_auth" & hh_num & ".txt", HomeDir & "\hhprogs\hh_auth.txt")
                copy_hhauth_file = -1
            End If
        Else
            MsgBox("There are no authorisation files available", MsgBoxStyle.Critical, "Download Programs")
        End If

nogofix:
        Exit Function

nogo:
        MsgBox(Err.Description)
        Resume nogofix
        Resume Next
    End Function

    Private Function get_auths(ByRef max_num As Short, ByRef num_text As String, ByRef first_num As Short) As Short

        On Error GoTo nogo

        Dim c As Short
        Dim first As Short
        Dim auth_list As String
        Dim dupe_list As String

        auth_list = ""
        dupe_list = ""
        For c = 1 To 50
            If file_exists(HomeDir & "\hhprogs\hh_auth" & CStr(c) & ".txt") Then
                ' first starts at 0 (False) and flips on the first hit, so the list gets no
                ' leading comma. For example, files 3, 5 and 9 give "3, 5, 9", with first_num 3
                ' and max_num 9.
                If first Then
                    auth_list = auth_list & ", " & CStr(c)
                    max_num = c
                Else
                    auth_list = CStr(c)
                    max_num = c
                    first_num = c
                    first = True
                End If
                ' This collects numbers that also have a same-numbered hhauth file without the
                ' underscore, for the warning below.
                If file_exists(HomeDir & "\hhprogs\hhauth" & CStr(c) & ".txt") Then dupe_list = dupe_list & " " & CStr(c)
            End If
        Next
        ' The function returns True only when at least one file was found; otherwise it keeps its
        ' default 0 and leaves num_text unchanged.
        If Len(auth_list) > 0 Then
            num_text = auth_list
            get_auths = True
        End If
        If dupe_list <> "" Then MsgBox("Warning!" & vbCr & vbCr & "Duplicate authorisation files for Psion and WinCE" & vbCr & vbCr & dupe_list, MsgBoxStyle.Exclamation, "Download Programs")


nogofix:
        Exit Function

nogo:
        MsgBox(Err.Description)
        Resume nogofix
        Resume Next
    End Function

End Module
