<Collection("SqlServer")>
Public Class MergedDataTests
    Inherits StubDatabase

    <Fact>
    Public Sub Merges_Up_To_The_First_Sub_Interval_Where_Nothing_Starts()
        Collar("H1")
        Write("Core", "Borehole_Id|Core_From|Core_To|Core_Size|Rod_Type", "H1|0|10|47.6|NQ")
        Write("Assay", "Borehole_Id|Assay_From|Assay_To|Silver|Gold|Copper|Uranium|UOM", "H1|2|3|1|12.5|3|4|g/t")
        Dim rows = New Borehole_Data("H1").Merged_Data

        Assert.Equal({"0-2", "2-3"}, rows.Select(Function(row) $"{row.Merged_From}-{row.Merged_To}"))
        Assert.Equal("NQ", rows(0).Merged_Rod_Type)
        Assert.Equal(0.0, rows(0).Merged_Assay_Gold)
        Assert.Equal("", rows(1).Merged_Rod_Type)
        Assert.Equal(12.5, rows(1).Merged_Assay_Gold)
        Assert.Equal("g/t", rows(1).Merged_UOM)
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
