''' <summary>
''' Before an action such as exiting, warns when locations of the current bar, Bar_ID, have no
''' counts. Check_Counts_Done walks locations 1 to Num_Locations and counts those flagged false in
''' LocationCounts. It skips any location whose name is empty or reads NOT USED, ignoring case and
''' surrounding spaces. It returns False only when the user declines at the prompt. Check_Exit adds
''' a final exit confirmation on top of that check.
''' </summary>
Module Checks

    Public Function Check_Counts_Done(ByVal msgstring As String) As Boolean

        Dim response As Integer
        Dim missing_location_name As String = ""
        Dim missing_location_count As Integer = 0
        Dim missing_location_num As Integer
        Dim l As Integer
        Dim check_ok As Boolean = True

        ' If Num_Locations is 0 the loop does not run, nothing is missing, and the function
        ' returns True without a prompt.
        For l = 1 To Bars(Bar_ID).Num_Locations
            If LocationCounts(Bar_ID, l) = False Then

                missing_location_name = LocationNames(Bar_ID, l)

                If Not (UCase(Trim(missing_location_name)) = "NOT USED" Or missing_location_name = "") Then
                    missing_location_count = missing_location_count + 1
                    missing_location_num = l
                End If

            End If
        Next

        ' With exactly one missing location, missing_location_num holds its index, so the prompt
        ' can name it. Uncounted locations named Cellar, an empty name and not used give a count
        ' of 1, and Cellar is named.
        If missing_location_count = 1 Then
            response = MsgBox("No counts made for " & vbCrLf & "   " & LocationNames(Bar_ID, missing_location_num) & vbCrLf & "Do you still want to " & msgstring & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex")
            If response = vbNo Then
                l = Bars(Bar_ID).Num_Locations
                check_ok = False
            End If
        ElseIf missing_location_count > 1 Then
            response = MsgBox("No counts made for multiple locations. Do you still want to " & msgstring & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex")
            If response = vbNo Then
                l = Bars(Bar_ID).Num_Locations
                check_ok = False
            End If
        End If

        Return check_ok

    End Function

    Public Function Check_Exit() As Boolean
        ' The function returns False unless the counts check passes and the user answers Yes,
        ' because it is assigned only on that path.
        If Check_Counts_Done("exit") Then
            If MsgBox("Are you sure you want to exit?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex") = MsgBoxResult.Yes Then
                Check_Exit = True
            End If
        End If

    End Function

End Module
