' Stand-in for Microsoft SQL Server, which can't be had here: the log-sheet stored procedures,
' run on the tables of the data folder. Tables are read afresh at each call.
Public Class Procedures
    Private ReadOnly _folder As String

    Public Sub New(folder As String)
        _folder = folder
    End Sub

    Private Function Load(name As String) As Table
        Return Table.Load(Path.Combine(_folder, name & ".tsv"))
    End Function

    ''' <summary>The result sets of one call, in the order the procedure returns them.</summary>
    Public Function Run(name As String, parameters As Dictionary(Of String, String)) As List(Of Table)
        Select Case name
            Case "spGetBoreHoleIDList_Logsheet"
                Dim collar = Load("Collar")
                Dim column = collar.Columns.IndexOf("Borehole_Id")
                Dim ids As New Table
                ids.Columns.Add("BoreholeID")
                ids.Types.Add(collar.Types(column))
                ids.Rows.AddRange(collar.Rows.Select(Function(row) New String() {row(column)}))
                Return New List(Of Table) From {ids}
            Case "spGetBoreHoleData_Logsheet"
                Dim id = parameters("@Borehole_ID")
                Dim sets = {"Collar", "Core", "Stratigraphy", "Recovery", "Geology", "Assay", "Survey"}.
                    Select(Function(table) Load(table).Where("Borehole_Id", id)).ToList()
                ' A collar without surveys gets one row of NULLs, as a left join from the collar gives.
                If sets(0).Rows.Count > 0 AndAlso sets(6).Rows.Count = 0 Then
                    sets(6).Rows.Add(New String(sets(6).Columns.Count - 1) {})
                End If
                Return sets
            Case "spGetLithologyImages_Logsheet"
                Return New List(Of Table) From {Load("Lithology_Images")}
            Case "spGetStratigraphyImages_Logsheet"
                Return New List(Of Table) From {Load("Stratigraphy_Images")}
            Case "spGetColorRanges_Logsheet"
                Return New List(Of Table) From {Load("Color_Ranges")}
            Case Else
                Throw New ArgumentException("Could not find stored procedure '" & name & "'.")
        End Select
    End Function
End Class
