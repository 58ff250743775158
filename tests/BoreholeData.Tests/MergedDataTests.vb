''' <summary>
''' Checks how Borehole_Data cuts a hole into sub-intervals at the start and end depths of every
''' record, and which values each merged row takes.
''' </summary>
<Collection("SqlServer")>
Public Class MergedDataTests
    Inherits StubDatabase

    <Fact>
    Public Sub Merges_Every_Sub_Interval_Where_A_Record_Starts()
        ' Nothing starts in 2-2.3, and 1.1 is a depth that Single can't hold exactly.
        Collar("H1")
        Write("Core", "Borehole_Id|Core_From|Core_To|Core_Size|Rod_Type", "H1|0|1.1|47.6|NQ", "H1|1.1|2.3|36.4|BQ")
        Write("Assay", "Borehole_Id|Assay_From|Assay_To|Silver|Gold|Copper|Uranium|UOM", "H1|1.5|2|1|12.5|3|4|g/t")
        Write("Geology", "Borehole_Id|Geology_From|Geology_To|Lithology", "H1|2.3|4|Shale")
        Dim rows = New Borehole_Data("H1").Merged_Data

        ' The depths 0, 1.1, 1.5, 2, 2.3 and 4 cut the hole into five pieces, and four of them
        ' remain.
        Assert.Equal({"0-1.1", "1.1-1.5", "1.5-2", "2.3-4"}, rows.Select(Function(row) $"{row.Merged_From}-{row.Merged_To}"))
        ' Only the row where a core record starts carries its rod type: 1.5-2 lies inside core
        ' 1.1-2.3, yet it gets an empty string.
        Assert.Equal({"NQ", "BQ", "", ""}, rows.Select(Function(row) row.Merged_Rod_Type))
        Assert.Equal(0.0, rows(0).Merged_Assay_Gold)
        Assert.Equal(12.5, rows(2).Merged_Assay_Gold)
        Assert.Equal("g/t", rows(2).Merged_UOM)
        Assert.Equal("Shale", rows(3).Merged_Lithology)
        ' Every merged row carries the collar's fields, whichever interval it comes from.
        For Each row In rows
            Assert.Equal("H1", row.Borehole_ID)
            Assert.True(row.Surface_Borehole)
            Assert.Equal(1234.5F, row.Collar_X)
            Assert.Equal(-20.0F, row.Collar_Y)
            Assert.Equal("Kleinfontein", row.Farm)
            Assert.Equal("Deep Core", row.Drilled_By)
            Assert.Equal("J. Mokoena", row.Logged_By)
        Next
    End Sub
End Class
