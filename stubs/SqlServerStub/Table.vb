' Stand-in for Microsoft SQL Server, which can't be had here: one table, read from a tab-separated
' file. Lines that start with # are comments, the first other line names the columns, and an
' empty cell is NULL. A column's SQL type follows from its non-empty cells.
Imports System.Globalization

Public Enum SqlType
    Int
    Float
    Bit
    VarBinary
    NVarChar
End Enum

Public Class Table
    Public Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture
    Public ReadOnly Columns As New List(Of String)
    Public ReadOnly Types As New List(Of SqlType)
    Public ReadOnly Rows As New List(Of String())

    Public Shared Function Load(path As String) As Table
        Dim table As New Table
        For Each line In File.ReadAllLines(path)
            If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
            Dim cells = line.Split(ControlChars.Tab)
            If table.Columns.Count = 0 Then
                table.Columns.AddRange(cells)
            Else
                Array.Resize(cells, table.Columns.Count)
                table.Rows.Add(cells)
            End If
        Next
        For i = 0 To table.Columns.Count - 1
            Dim column = i
            table.Types.Add(ColumnType(table.Rows.Select(Function(row) row(column)).Where(Function(cell) Not String.IsNullOrEmpty(cell)).ToList()))
        Next
        Return table
    End Function

    Private Shared Function ColumnType(cells As List(Of String)) As SqlType
        If cells.Count = 0 Then Return SqlType.NVarChar
        If cells.All(Function(cell) Integer.TryParse(cell, NumberStyles.AllowLeadingSign, Invariant, Nothing)) Then Return SqlType.Int
        If cells.All(Function(cell) Double.TryParse(cell, NumberStyles.Float, Invariant, Nothing)) Then Return SqlType.Float
        If cells.All(Function(cell) cell.Equals("True", StringComparison.OrdinalIgnoreCase) OrElse cell.Equals("False", StringComparison.OrdinalIgnoreCase)) Then Return SqlType.Bit
        If cells.All(Function(cell) cell.StartsWith("0x", StringComparison.OrdinalIgnoreCase)) Then Return SqlType.VarBinary
        Return SqlType.NVarChar
    End Function

    ''' <summary>The rows whose cell in the named column equals value, with the same columns.</summary>
    Public Function Where(column As String, value As String) As Table
        Dim index = Columns.IndexOf(column)
        Dim result As New Table
        result.Columns.AddRange(Columns)
        result.Types.AddRange(Types)
        result.Rows.AddRange(Rows.Where(Function(row) String.Equals(row(index), value, StringComparison.OrdinalIgnoreCase)))
        Return result
    End Function

    Public Shared Function HexBytes(cell As String) As Byte()
        Dim data((cell.Length - 2) \ 2 - 1) As Byte
        For i = 0 To data.Length - 1
            data(i) = Byte.Parse(cell.Substring(2 + i * 2, 2), NumberStyles.HexNumber)
        Next
        Return data
    End Function
End Class
