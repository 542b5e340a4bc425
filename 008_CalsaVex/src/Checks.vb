Option Strict Off
Option Explicit On
Module Checks
	
	''' <summary>
	''' Counts the current bar's uncounted locations, ignoring blank names and names that trim and
	''' uppercase to NOT USED. Returns False only when the user answers No. If nothing is missing,
	''' no question is asked.
	''' </summary>
	Public Function Check_Counts_Done(ByVal msgstring As String) As Boolean
		Dim ans As Integer
		Dim count As Integer
		Dim i As Integer
		Dim loc_not_counted As String
		loc_not_counted = ""

		count = 0
		' Loop thru locations to check if counts have been done
		
		Dim loc_not_counted_bar As String = ""
		Check_Counts_Done = True
		For i = 1 To Bars(Bar_ID).Num_Locations
			If LocationCounts(i) = False Then
				loc_not_counted = LocationNames(Bar_ID, i)
				' Have to allow for not used location as need to avoid those too
				If Not ((UCase(Trim(loc_not_counted)) = "NOT USED") Or (loc_not_counted = "")) Then
					count = count + 1
					' Only the last uncounted name is kept, because it is shown only when exactly
					' one location is missing.
					loc_not_counted_bar = LocationNames(Bar_ID, i)
				End If
			End If
		Next 
		If count = 1 Then
			ans = MsgBox("No counts made for " & vbCrLf & "   " & loc_not_counted_bar & vbCrLf & "Do you still want to " & msgstring & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CalsaVex Food")
			If ans = MsgBoxResult.No Then
				i = Bars(Bar_ID).Num_Locations
				Check_Counts_Done = False
			End If
		ElseIf count > 1 Then
			ans = MsgBox("No counts made for multiple locations. Do you still want to " & msgstring & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CalsaVex Food")
			If ans = MsgBoxResult.No Then
				i = Bars(Bar_ID).Num_Locations
				Check_Counts_Done = False
			End If
		End If
	End Function
	
	''' <summary>
	''' Returns True only if the count check passes and the user then confirms. Every other path
	''' returns the default False.
	''' </summary>
	Public Function Check_Exit() As Boolean
		' Ensure that all counts have been done before allowing to exit
		
		' 4.7.1 ask whether to exit if no counts done, not just failed to count one location
		If Check_Counts_Done("exit") Then
			' 4.7.9 Just change msg - not Yes / On but Yes / No
			If MsgBox("Are you sure you want to exit?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CalsaVex Food") = MsgBoxResult.Yes Then
				' Exit application
				Check_Exit = True
			End If
		Else 
			' no exit - message already shown if only one count missing, otherwise not needed
			' So just drop to end
		End If
	End Function
End Module
