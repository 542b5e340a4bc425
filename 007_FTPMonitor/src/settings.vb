' Persists the home folder path in C:\Stocks8\link.txt through file number 1: get_settings reads
' HomeDir from the file's first line, and save_settings writes it back. Any error shows its
' message and jumps to the exit label that closes files.
Option Strict Off
Option Explicit On
Module settings

	Function get_settings() As Short
		On Error GoTo Err_Handler
		' Closing every open file first frees number 1 for the open below.
		FileClose()
		Dim file_name As String
		Dim objText1 As String
		file_name = "C:\Stocks8\link.txt"
		If file_exists(file_name) Then
			FileOpen(1, "C:\Stocks8\link.txt", OpenMode.Input)
			If Not EOF(1) Then objText1 = LineInput(1)
			objText1 = Trim(objText1)
			FileClose()
			' An empty file or a blank first line falls back to the default folder.
			If IsDBNull(objText1) Or objText1 = "" Then objText1 = "C:\Stocks8"
			If path_exists(objText1) Then
				If objText1 <> "C:\Stocks8" Then MsgBox("Network path set to  " & vbCr & vbCr & objText1, MsgBoxStyle.Information, "CalsaVex Link")
				HomeDir = objText1
			Else
				MsgBox("Network path not found  " & vbCr & vbCr & objText1 & vbCr & vbCr & "defaulting to C:\Stocks8", MsgBoxStyle.Exclamation, "CalsaVex Link")
				HomeDir = "C:\Stocks8"
			End If
		Else
			HomeDir = "C:\Stocks8"
		End If

Exit_Err_Handler:
		FileClose()
		Exit Function
Err_Handler:
		MsgBox(Err.Description)
		Resume Exit_Err_Handler
		Resume Next

	End Function

	Function save_settings() As Short
		On Error GoTo Err_Handler
		FileClose()
		FileOpen(1, "C:\Stocks8\link.txt", OpenMode.Output)
		PrintLine(1, HomeDir)
Exit_Err_Handler:
		FileClose()
		Exit Function
Err_Handler:
		MsgBox(Err.Description)
		Resume Exit_Err_Handler
		Resume Next


	End Function


End Module
