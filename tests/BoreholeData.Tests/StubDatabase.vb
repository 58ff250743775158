<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
End Class

''' <summary>
''' Starts the SQL Server stand-in on the port of the test's DatabaseConnection, over a temporary
''' folder in which every table is empty, and stops it after the test.
''' </summary>
Public MustInherit Class StubDatabase
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _server As SqlServerStub.Server

    Protected Sub New()
        Directory.CreateDirectory(_folder)
        For Each table In {"Collar", "Core", "Stratigraphy", "Recovery", "Geology", "Assay", "Survey", "Lithology_Images", "Stratigraphy_Images", "Color_Ranges"}
            Write(table, "Borehole_Id")
        Next
        Dim port = New SqlConnectionStringBuilder(Database.Connection()).DataSource.Split(","c)(1)
        _server = New SqlServerStub.Server(CInt(port), _folder)
        _server.Start()
    End Sub

    ''' <summary>Writes a table: the header and each row with their cells separated by |.</summary>
    Protected Sub Write(table As String, header As String, ParamArray rows As String())
        File.WriteAllLines(Path.Combine(_folder, table & ".tsv"), {header}.Concat(rows).Select(Function(line) line.Replace("|", vbTab)))
    End Sub

    ''' <summary>Collar rows with the header fields that the merge copies.</summary>
    Protected Sub Collar(ParamArray ids As String())
        Write("Collar", "Borehole_Id|Surface_Borehole|Xcollar|Ycollar|Zcollar|Farm|Drilling_Company|Logged_By",
              ids.Select(Function(id) id & "|True|1234.5|-20|1500|Kleinfontein|Deep Core|J. Mokoena").ToArray())
    End Sub

    ''' <summary>A PNG picture of the given size, as the 0x hex of a VARBINARY cell.</summary>
    Protected Shared Function Png(width As Integer, height As Integer) As String
        Using picture As New Bitmap(width, height), stream As New MemoryStream
            picture.Save(stream, Imaging.ImageFormat.Png)
            Return "0x" & BitConverter.ToString(stream.ToArray()).Replace("-", "")
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
        Directory.Delete(_folder, True)
    End Sub
End Class
