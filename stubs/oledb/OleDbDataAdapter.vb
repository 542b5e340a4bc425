' Stand-in for the Jet text provider that OleDbDataAdapter reaches (Mono has none: its adapter
' throws NotImplementedException). Only what the programs call: New(select, connection string),
' Fill(DataTable), Dispose. Fill reads the delimited file named in the select ("select * from
' [file]") from the folder in "Data Source=", as the Jet text driver gives it with HDR=No: columns
' F1..Fn, a column whose fields are all whole numbers as numbers, empty fields as DBNull. Compiled
' into the programs that use it; a class declared in the project is chosen over System.Data's.
Imports System.Data
Imports Microsoft.VisualBasic.FileIO

Namespace Global.System.Data.OleDb
    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly fileName As String

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            Dim folder = Text.RegularExpressions.Regex.Match(selectConnectionString, "Data Source=([^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
            Dim table = Text.RegularExpressions.Regex.Match(selectCommandText, "\[([^\]]+)\]").Groups(1).Value
            fileName = folder.TrimEnd("\"c, "/"c) & "\" & table
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            Dim rows As New List(Of String())
            Using parser As New TextFieldParser(New IO.StreamReader(fileName))
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                Do Until parser.EndOfData
                    rows.Add(parser.ReadFields())
                Loop
            End Using
            Dim columns = If(rows.Count = 0, 0, rows.Max(Function(r) r.Length))
            For c = 0 To columns - 1
                Dim column = c
                Dim whole = rows.Any(Function(r) column < r.Length AndAlso r(column) <> "") AndAlso
                    rows.All(Function(r) column >= r.Length OrElse r(column) = "" OrElse Integer.TryParse(r(column), Nothing))
                dataTable.Columns.Add("F" & (c + 1), If(whole, GetType(Integer), GetType(String)))
            Next
            For Each fields In rows
                Dim row = dataTable.NewRow()
                For c = 0 To fields.Length - 1
                    If fields(c) <> "" Then row(c) = fields(c)
                Next
                dataTable.Rows.Add(row)
            Next
            Return rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
