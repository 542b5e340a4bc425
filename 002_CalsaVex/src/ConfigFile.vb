' Loads and saves an outlet's config text file. Its first line holds outlet-wide fields, and the
' lines after it list each bar followed by that bar's location names. Read_Config_File fills the
' shared bar and location tables and picks the current bar and location, while
' Read_Config_File_Topline parses only the first line of any named file. write_config_file keeps
' the stored first line as it is, rebuilds the bar and location lines from the tables, and swaps
' the result in through a temporary file. The reader and writer must agree on field order and on
' the bar index range.
Option Explicit On
Option Strict On

Imports System.IO.File
Imports System.Math

Module ConfigFile

    Public Function Read_Config_File(ByVal barnumber As Integer) As Boolean
        'Loads the config file into products array
        'barnumber is the current count subject BEFORE any changes
        Dim Config_Stream As System.IO.StreamReader = Nothing
        ' Any failure, such as a malformed number or a file with too few lines, jumps to
        ' ErrorTrap, and the result then stays False.
        On Error GoTo ErrorTrap
        If System.IO.File.Exists(Config_File) Then
            Config_Stream = System.IO.File.OpenText(Config_File)

            Dim str1 As String
            Dim parameter As String
            Dim Config_File_Date_str As String
            'about the outlet
            str1 = Config_Stream.ReadLine()
            ' startpos is reset to 1 before each new line is passed to get_parameter, as in every
            ' line parse in this module.
            startpos = 1
            outlet_name = get_parameter(str1, True, False)
            outlet_id = CLng(Val(get_parameter(str1, True, False)))
            num_bars = CInt(get_parameter(str1, False, False))
            ' Fields 4, 5, 6 and 8 are read only to step past them; the period end is field 7, the
            ' master outlet is field 9 and the config date is the last field.
            parameter = get_parameter(str1, False, False)

            parameter = get_parameter(str1, True, False)
            parameter = get_parameter(str1, True, False)
            Dim period_end_str As String = get_parameter(str1, True, False)
            parameter = get_parameter(str1, True, False)
            masterOutlet = CInt(get_parameter(str1, False, False))
            Config_File_Date_str = get_parameter(str1, True, True)

            ' The period end is stored month-day-year, so "3-31-2021" splits into 3, 31 and 2021
            ' and becomes 31 March 2021.
            Dim period_end As Date = New Date(CInt(period_end_str.Split("-"c)(2)), CInt(period_end_str.Split("-"c)(0)), CInt(period_end_str.Split("-"c)(1)))
            'if the period end and now are more than 2 days out give a warning
            If DateDiff(DateInterval.Day, period_end, Now()) > 2 Or DateDiff(DateInterval.Day, period_end, Now()) < -2 Then
                MsgBox("Period end date : " & period_end.Day & "-" & period_end.Month & "-" & period_end.Year _
                                & vbCrLf & "Scanner date : " & Now().Day & "-" & Now.Month & "-" & Now.Year _
                                & vbCrLf & "Check the date is set correctly on the scanner" _
                                , MsgBoxStyle.Exclamation)
            End If

            Dim bar, bar1 As Integer
            Dim Locations As Integer
            Dim location_index As Integer
            ' With more than one bar the indexes run from 0 to num_bars-1, so 3 bars fill 0, 1 and
            ' 2; with one bar or none, only index 1 is read. write_config_file uses the same
            ' range.
            If num_bars > 1 Then
                bar = 0
                bar1 = num_bars - 1
            Else
                bar = 1
                bar1 = 1
            End If
            Location_Name = ""
            'get the next parameters from the config file
            For bar = bar To bar1
                str1 = Config_Stream.ReadLine()
                startpos = 1
                Bars(bar).Bar_Name = get_parameter(str1, True, False)
                ' After each bar line come exactly Num_Locations lines, each holding one location
                ' name stored at LocationNames(bar, 1..count).
                Bars(bar).Num_Locations = CInt(get_parameter(str1, False, True))
                For Locations = 1 To Bars(bar).Num_Locations
                    str1 = Config_Stream.ReadLine()
                    startpos = 1
                    LocationNames(bar, Locations) = get_parameter(str1, True, True)

                Next
            Next
            ' barnumber must be an index that was just read. It selects the current bar name and
            ' that bar's first location, or an empty location name when the bar has none.
            Bar_Name = Bars(barnumber).Bar_Name
            If Bars(barnumber).Num_Locations > 0 Then
                Location_Name = LocationNames(barnumber, 1)
            Else
                Location_Name = ""
            End If
            Location_ID = 1
            ' Clears both per-location flags for bars 0 to Z_Max_Bars and slots 0 to 101, so no
            ' count state is carried over from an earlier load.
            For bar = 0 To Z_Max_Bars
                For location_index = 0 To 101
                    LocationCounts(bar, location_index) = False
                    LocationPreviousCountApplied(bar, location_index) = False
                Next
            Next
            Config_Stream.Close()
            Read_Config_File = True
        Else
            ' The result is never assigned on this path, so the function returns False.
            MsgBox("Config file not found." & vbLf _
                        & "You may not have downloaded from StockManager.", MsgBoxStyle.OkOnly, "CalsaVex")
        End If

Finish:
        Exit Function
ErrorTrap:
        ' A parse can fail partway through the file, so the stream is closed here; the function
        ' then returns False.
        If Config_Stream IsNot Nothing Then Config_Stream.Close()
        MsgBox(Err.Description)
        Resume Finish
        Resume Next
    End Function

    ''' <summary>
    ''' Reads line one of an outlet's config file at filename, as Read_Config_File parses it: the
    ''' outlet name and id, the period start (field 6) and period end (field 7), both month-day-year.
    ''' Returns False if the file is missing or the line can't be read.
    ''' </summary>
    Public Function Read_Config_File_Topline(ByVal filename As String, ByRef name As String, ByRef id As Long, ByRef period_start As Date, ByRef period_end As Date) As Boolean
        On Error GoTo ErrorTrap
        If System.IO.File.Exists(filename) Then
            Dim str1 As String
            ' Only the first line is needed, so the file is closed before parsing starts.
            Using Config_Stream As System.IO.StreamReader = System.IO.File.OpenText(filename)
                str1 = Config_Stream.ReadLine()
            End Using
            startpos = 1
            name = get_parameter(str1, True, False)
            id = CLng(Val(get_parameter(str1, True, False)))
            ' Fields 3 to 5 are skipped so that the next two reads land on fields 6 and 7.
            For field As Integer = 3 To 5
                get_parameter(str1, True, False)
            Next
            Dim dates(1) As Date
            For i As Integer = 0 To 1
                Dim parts() As String = get_parameter(str1, True, False).Split("-"c)
                dates(i) = New Date(CInt(parts(2)), CInt(parts(0)), CInt(parts(1)))
            Next
            period_start = dates(0)
            period_end = dates(1)
            Read_Config_File_Topline = True
        End If

Finish:
        Exit Function
ErrorTrap:
        ' Errors are dropped without a message; the result stays False, and the ByRef outputs may
        ' already be partly set.
        Resume Finish
    End Function

    Public Function write_config_file() As Boolean

        'copies the current field into a temp file
        'writes the new fields to this temp file
        'save the temp config file in the current one

        'Note !!! The new config can have one more location !!!

        Dim out_location As Integer
        Dim Valid_Date As String
        Dim bar As Integer
        Dim bar1 As Integer
        Dim Scan_time As String
        On Error GoTo ErrorTrap

        Valid_Date = "1-1-2013"
        Scan_time = "10:10"
        write_config_file = True

        If System.IO.File.Exists(Temp_Config_File) Then
            System.IO.File.Delete(Temp_Config_File)
        End If

        Dim first_line As String

        If System.IO.File.Exists(Config_File) Then
            Dim Config_Stream As System.IO.StreamReader
            Config_Stream = System.IO.File.OpenText(Config_File)
            ' The outlet line is copied as it is, so saving changes only the bar and location
            ' lines.
            first_line = Config_Stream.ReadLine()
            Config_Stream.Close()
        Else
            MsgBox("Config file has been deleted", MsgBoxStyle.Exclamation, "Fatal Error")
            Return False
        End If
        Dim Config_Temp_Stream As System.IO.StreamWriter
        Config_Temp_Stream = System.IO.File.CreateText(Temp_Config_File)

        Config_Temp_Stream.WriteLine(first_line)
        If num_bars > 1 Then
            bar = 0
            bar1 = num_bars - 1
        Else
            bar = 1
            bar1 = 1
        End If
        For bar = bar To bar1
            ' Writes the layout Read_Config_File expects: the quoted bar name, a comma and the
            ' location count, then one quoted name per location.
            Config_Temp_Stream.WriteLine(Chr(34) & Bars(bar).Bar_Name & Chr(34) & "," & Bars(bar).Num_Locations)
            For out_location = 1 To Bars(bar).Num_Locations
                Config_Temp_Stream.WriteLine(Chr(34) & LocationNames(bar, out_location) & Chr(34))
            Next
        Next
        Config_Temp_Stream.Flush()
        Config_Temp_Stream.Close()

        ' The config is replaced only after the temp file is fully written and closed, so a
        ' failure while writing the temp file leaves the old config untouched.
        If System.IO.File.Exists(Config_File) Then
            System.IO.File.Delete(Config_File)
        End If

        System.IO.File.Copy(Temp_Config_File, Config_File)

Finish:
        Exit Function

ErrorTrap:
        MsgBox(Err.Description)
        write_config_file = False
        Resume Finish
        Resume Next

    End Function
End Module
