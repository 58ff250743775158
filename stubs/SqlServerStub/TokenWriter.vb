' Stand-in for Microsoft SQL Server, which can't be had here: writes the TDS reply tokens
' (COLMETADATA, ROW, DONE, ERROR) in little-endian order, as the client reads them.
Public Class TokenWriter
    Private ReadOnly _stream As New MemoryStream
    Private ReadOnly _writer As New BinaryWriter(_stream)

    ''' <summary>The SQL collation of the server and its strings: LCID 0x0409, case-insensitive, sort id 52.</summary>
    Public Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}

    Public Function Bytes(ParamArray values As Byte()) As TokenWriter
        _writer.Write(values)
        Return Me
    End Function

    Public Function Int16(value As Integer) As TokenWriter
        _writer.Write(CUShort(value))
        Return Me
    End Function

    ''' <summary>B_VARCHAR: a character count in one byte, then UTF-16.</summary>
    Public Function BVarChar(text As String) As TokenWriter
        _writer.Write(CByte(text.Length))
        _writer.Write(Encoding.Unicode.GetBytes(text))
        Return Me
    End Function

    ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF).</summary>
    Public Function Done(token As Byte, status As Integer, command As Integer, rows As Long) As TokenWriter
        Bytes(token).Int16(status).Int16(command)
        _writer.Write(rows)
        Return Me
    End Function

    Public Function ErrorToken(message As String) As TokenWriter
        ' Number 50000, state 1, class 16, message, empty server and procedure names, line 1.
        Bytes(&HAA).Int16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + 1 + 4)
        _writer.Write(50000)
        Bytes(1, 16).Int16(message.Length)
        _writer.Write(Encoding.Unicode.GetBytes(message))
        _writer.Write(CByte(0))
        _writer.Write(CByte(0))
        _writer.Write(1)
        Return Me
    End Function

    ''' <summary>COLMETADATA, one ROW per row and DONEINPROC with the row count.</summary>
    Public Sub ResultSet(table As Table)
        Bytes(&H81).Int16(table.Columns.Count)
        For i = 0 To table.Columns.Count - 1
            _writer.Write(0) ' user type
            Int16(1) ' flags: nullable
            Select Case table.Types(i)
                Case SqlType.Int : Bytes(&H26, 4)
                Case SqlType.Float : Bytes(&H6D, 8)
                Case SqlType.Bit : Bytes(&H68, 1)
                Case SqlType.VarBinary : Bytes(&HA5, &HFF, &HFF)
                Case Else : Bytes(&HE7).Int16(8000).Bytes(Collation)
            End Select
            BVarChar(table.Columns(i))
        Next
        For Each row In table.Rows
            Bytes(&HD1)
            For i = 0 To table.Columns.Count - 1
                Value(table.Types(i), row(i))
            Next
        Next
        Done(&HFF, &H11, &HC1, table.Rows.Count)
    End Sub

    Private Sub Value(type As SqlType, cell As String)
        Dim isNull = String.IsNullOrEmpty(cell)
        Select Case type
            Case SqlType.Int
                If isNull Then Bytes(0) Else Bytes(4)._writer.Write(Integer.Parse(cell, Table.Invariant))
            Case SqlType.Float
                If isNull Then Bytes(0) Else Bytes(8)._writer.Write(Double.Parse(cell, Table.Invariant))
            Case SqlType.Bit
                If isNull Then Bytes(0) Else Bytes(1, If(Boolean.Parse(cell), 1, 0))
            Case SqlType.VarBinary
                If isNull Then
                    _writer.Write(-1L)
                Else
                    Dim data = Table.HexBytes(cell)
                    _writer.Write(CLng(data.Length))
                    If data.Length > 0 Then
                        _writer.Write(data.Length)
                        _writer.Write(data)
                    End If
                    _writer.Write(0)
                End If
            Case Else
                If isNull Then
                    Int16(&HFFFF)
                Else
                    Int16(cell.Length * 2)
                    _writer.Write(Encoding.Unicode.GetBytes(cell))
                End If
        End Select
    End Sub

    Public Function ToArray() As Byte()
        _writer.Flush()
        Return _stream.ToArray()
    End Function
End Class
