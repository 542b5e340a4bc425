' Lets the user choose a handheld unit and copies that unit's numbered authorisation file onto the
' unnumbered file name. get_auths scans numbers 1 to 50 for existing files and returns their list
' along with the lowest and highest number. copy_hhauth_file then prompts until a valid unit is
' chosen or the prompt is cancelled. The doing_food flag switches both functions to the hf_ paths.
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Module Auth

    Public Function copy_hhauth_file(ByRef hh_num As String) As Short

        ' hh_num output is set to the handheld number entered
        ' Returns      0 - No hh_num selected, or an error occurs
        '          not 0 - unit selected

        Dim authfile As String
        Dim first_num As Short
        Dim found As Short
        Dim user_input As String
        Dim auth_dir As String
        Dim reply As String = ""
        On Error GoTo err_copy_hhauth_file

        ' Zero is the failure result, and hh_num is cleared so that a cancel or an error leaves it
        ' empty.
        copy_hhauth_file = 0
        hh_num = ""
        user_input = ""

        If doing_food Then
            auth_dir = "\hhprogs\hf_auth"
        Else
            auth_dir = "\hhprogs\hh_auth"
        End If

        ' found receives the highest existing file number, reply receives the comma list and
        ' first_num receives the lowest number.
        If get_auths(max_num:=found, num_text:=reply, first_num:=first_num) Then

            ' found is 1 only when file 1 is the only file, so no prompt is needed.
            If found = 1 Then
                hh_num = 1
            Else

                ' The loop ends once user_input is set to a nonempty value; only invalid input
                ' resets it to empty and asks again.
                While user_input = ""

                    user_input = _
                    InputBox("Type the number of the unit" & vbCrLf _
                              & vbCrLf & reply, "Send App", first_num)

                    If user_input = "" Then
                        MsgBox("Send cancelled")
                        user_input = "a"

                    ElseIf Not IsNumeric(user_input) Or Len(user_input) > 2 _
                    Or Val(user_input) < 1 Or Val(user_input) > 50 Then

                        MsgBox("You must input a whole number between 1 and " & 50)
                        user_input = ""

                    Else

                        authfile = Publics.HomeDir & auth_dir & user_input _
                                    & ".txt"

                        If file_exists(authfile) Then
                            hh_num = user_input
                            user_input = "a"
                            'The filename is OK
                        Else

                            ' user_input still holds the number here, so the loop ends with hh_num
                            ' empty and the function returns 0.
                            MsgBox("Authorisation file not found for CalsaVex " _
                            & user_input)

                        End If

                    End If

                End While

            End If

            If hh_num <> "" Then
                ' For example, unit 3 copies hh_auth3.txt over hh_auth.txt.
                FileCopy(Publics.HomeDir & auth_dir & hh_num & ".txt", Publics.HomeDir & auth_dir & ".txt")
                ' True converts to -1 as a Short, which callers see as not 0.
                copy_hhauth_file = True
            End If

        Else

            MsgBox("There are no authorisation files available", MsgBoxStyle.Critical, "Send App")

        End If

exit_copy_hhauth_file:
        Exit Function
err_copy_hhauth_file:
        MsgBox(Err.Description)
        Resume exit_copy_hhauth_file
        Resume Next

    End Function
    ''' <summary>
    ''' Returns True when at least one numbered file exists and 0 otherwise, since the result is
    ''' never set when nothing is found.
    ''' </summary>
    Private Function get_auths(ByRef max_num As Short, ByRef num_text As String, ByRef first_num As Short) As Short

        'Function used to get max authorisation_file number
        'as well as available authorisation file numbers
        'It returns True if available authorisation files exist

        Dim hhtxt As String = "", i As Short
        Dim hhauth As String, hhtxt_auths As String
        Dim prev_found As Short
        Dim double_found As String = ""
        If doing_food Then
            hhauth = "\hhprogs\hf_auth"
            hhtxt_auths = "\hhprogs\hfauth"
        Else
            hhauth = "\hhprogs\hh_auth"
            hhtxt_auths = "\hhprogs\hhauth"
        End If

        On Error GoTo err_get_auths

        ' With files 2, 5 and 7 present, hhtxt becomes "2, 5, 7", first_num becomes 2 and max_num
        ' becomes 7.
        For i = 1 To 50
            If file_exists(Publics.HomeDir & hhauth & i & ".txt") Then
                If prev_found Then
                    hhtxt = hhtxt & ", " & i
                    max_num = i
                Else
                    hhtxt = CStr(i)
                    max_num = i
                    first_num = i
                    prev_found = True
                End If
                ' A unit that has files under both the underscored and the plain name is collected
                ' for the duplicate warning.
                If file_exists(Publics.HomeDir & hhtxt_auths & i & ".txt") Then
                    double_found = double_found & " " & CStr(i)
                End If
            End If
        Next

        If Len(hhtxt) > 0 Then
            num_text = hhtxt
            get_auths = True
        End If
        If double_found <> "" Then
            MsgBox("Warning!" & vbCr & vbCr & "Duplicate authorisation files for Psion and WinCE" & vbCr & vbCr & double_found, MsgBoxStyle.Exclamation, "Send App")
        End If

exit_get_auths:
        Exit Function
err_get_auths:
        MsgBox(Err.Description)
        Resume exit_get_auths
        Resume Next

    End Function
End Module
