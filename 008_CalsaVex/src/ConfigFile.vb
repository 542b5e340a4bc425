' Loads and saves the configuration text file that describes the outlet, its bars and their
' locations. Read_Config_File parses a header line into outlet globals, then for each bar a line
' with its name and location count followed by one line per location name, filling Bars and
' LocationNames and clearing the per-location count flags. write_config_file rebuilds the file
' from those same arrays, keeping the header line unchanged and using the same bar range rule, so
' a file it writes reads back into the same layout.
Option Strict Off
Option Explicit On
Module ConfigFile
	
	'UPGRADE_NOTE: inputstring was upgraded to inputstring_Renamed.
	Public Function Read_Config_File(ByVal barnumber As Integer) As Boolean
		On Error GoTo err_Read_Config_File
		
		Dim f As System.IO.StreamReader
        Dim inputstring_Renamed As String
		Dim bar_num As Integer
		Dim loc_num As Integer
		Dim loc_name As String
		Dim low_bar, high_bar As Integer
		Dim ok As Boolean
		Dim empty_string As String
		Dim startindex As Integer
		Dim loc_index As Integer
		
		Dim loc_string As String
		Dim old_loc_name As String
		
		Dim check_date As Date
		
		If System.IO.File.Exists(Config_File) Then
			f = System.IO.File.OpenText(Config_File)
			inputstring_Renamed = f.ReadLine
            ' startpos is module-level state shared with the get_parameter calls and is set back
            ' to 1 before each new line is parsed.
            startpos = 1
			outlet_name = get_parameter(inputstring_Renamed, True, False)
            outlet_id = Val(get_parameter(inputstring_Renamed, True, False))
			num_bars = CInt(get_parameter(inputstring_Renamed, False, False))
			' Header fields are read strictly by position; values stored in empty_string and
			' efas_id_not_used are read only to step past their fields.
			empty_string = get_parameter(inputstring_Renamed, False, False)
			Dim efas_id_not_used As String ' Merge back for 6.5
            efas_id_not_used = get_parameter(inputstring_Renamed, True, False)
            ' 11.1 Allow for 2 more parameters
            empty_string = get_parameter(inputstring_Renamed, True, False)
            empty_string = get_parameter(inputstring_Renamed, True, False)

            Dim sdef_list As String
            sdef_list = get_parameter(inputstring_Renamed, True, False)
			masterOutlet = CInt(get_parameter(inputstring_Renamed, False, False))
            empty_string = get_parameter(inputstring_Renamed, True, True)
            ' Can be wrong - correct on basis of bars available
			If num_bars > 1 Then
				low_bar = 0
				high_bar = num_bars - 1
			Else
				low_bar = 1
				high_bar = 1
			End If
			Location_Name = ""
			' Each bar line's location count decides how many following lines are taken as its
			' locations, so a count that disagrees with the file shifts every later bar.
			For bar_num = low_bar To high_bar
                inputstring_Renamed = f.ReadLine
                startpos = 1
                Bars(bar_num).Bar_Name = get_parameter(inputstring_Renamed, True, False)
                Bars(bar_num).Num_Locations = CInt(get_parameter(inputstring_Renamed, False, True))
				For loc_num = 1 To Bars(bar_num).Num_Locations
                    inputstring_Renamed = f.ReadLine
                    startpos = 1
                    LocationNames(bar_num, loc_num) = get_parameter(inputstring_Renamed, True, True)
				Next loc_num
			Next bar_num
			' The chosen bar's name and its first location become current; a bar with no locations
			' gets an empty location name.
			Bar_Name = Bars(barnumber).Bar_Name
			If Bars(barnumber).Num_Locations > 0 Then
				Location_Name = LocationNames(barnumber, 1)
			Else
				Location_Name = ""
			End If
			Location_ID = 1
			' Clears count flags for indexes 0 to 101 so no location starts out marked as counted
			' after a reload.
			For loc_index = 0 To 101
				LocationCounts(loc_index) = False
			Next loc_index
			
			f.Close()
            Read_Config_File = True
        Else ' Stock Manager has cleared the config_file deliberately
            MsgBox("Config file not found." & vbLf & "You may not have downloaded from StockManager.", , "CalsaVex Food")
        End If
Fin_Read_Config_File: 
		Exit Function
		
err_Read_Config_File: 
		If f IsNot Nothing Then f.Close()
		MsgBox(Err.Description)
		Resume Fin_Read_Config_File
		Resume Next
	End Function
	
	''' <summary>
	''' Returns False when the existing config file is missing or any error occurs, True otherwise.
	''' </summary>
	Public Function write_config_file() As Boolean
		On Error GoTo err_write_config_file
		
		Dim f As System.IO.StreamReader
		Dim fw As System.IO.StreamWriter
		Dim inputstring As String
		Dim low_bar, high_bar As Integer
		Dim bar_num As Integer
		Dim loc_num As Integer
		Dim temp_date As String
		Dim temp_close_time As String
		
		temp_date = "1-1-2013" ' Just dummy as will not set this ever
		temp_close_time = "10:10"
		
		write_config_file = True    ' No error
		
		If System.IO.File.Exists(Temp_Config_File) Then
			System.IO.File.Delete(Temp_Config_File)
		End If
		
		If System.IO.File.Exists(Config_File) Then
			f = System.IO.File.OpenText(Config_File)
			
			' Only the header line is kept from the old file; bar and location lines are
			' regenerated from memory.
			inputstring = f.ReadLine
			f.Close()
		Else
			MsgBox("Config file has been deleted", MsgBoxStyle.Exclamation, "Fatal Error")
			write_config_file = False
			Exit Function
		End If
		
		' Writing to the temp file first means the old config is deleted only after the new
		' content has been flushed and closed.
		fw = System.IO.File.CreateText(Temp_Config_File)
		
		fw.WriteLine(inputstring)
		
		If num_bars > 1 Then
			low_bar = 0
			high_bar = num_bars - 1
		Else
			low_bar = 1
			high_bar = 1
		End If
		For bar_num = low_bar To high_bar
			' Ensure quotes are written to allow for different lengths
			fw.WriteLine("""" & Bars(bar_num).Bar_Name & """," & CStr(Bars(bar_num).Num_Locations))
			For loc_num = 1 To Bars(bar_num).Num_Locations
				fw.WriteLine("""" & LocationNames(bar_num, loc_num) & """")
			Next loc_num
		Next bar_num
		
		fw.Flush()
		fw.Close()
		
		If System.IO.File.Exists(Config_File) Then
			System.IO.File.Delete(Config_File)
		End If
		
		' Copy leaves the temp file in place; it is deleted at the start of the next call.
		System.IO.File.Copy(Temp_Config_File, Config_File)
		
Fin_write_config_file: 
		Exit Function
		
err_write_config_file: 
		MsgBox(Err.Description)
		write_config_file = False
		Resume Fin_write_config_file
		Resume Next
	End Function
	
End Module
