<Collection("SqlServer")>
Public Class BoreholeDataTests
    Inherits StubDatabase

    <Fact>
    Public Sub Loads_The_Seven_Lists_Of_A_Hole_And_Sums_Their_Lengths()
        Collar("H1", "H2")
        Write("Core", "Borehole_Id|Core_From|Core_To", "H1|0|4", "H2|0|9", "H1|3|6")
        Write("Stratigraphy", "Borehole_Id|Strat_From|Strat_To|Stratigraphy", "H1|0|6|Elsburg")
        Write("Recovery", "Borehole_Id|Recovery_From|Recovery_To", "H1|0|5.5")
        Write("Geology", "Borehole_Id|Geology_From|Geology_To|Lithology", "H1|0|2|Shale", "H1|2|6|Sandstone")
        Write("Assay", "Borehole_Id|Assay_From|Assay_To|Silver|Gold|Copper|Uranium|UOM", "H1|2|3|1|2|3|4|g/t")
        Write("Survey", "Borehole_Id|Depth|Dip", "H1|0|-90", "H1|10|-89.5", "H2|0|-80")
        Dim hole As New Borehole_Data("H1")

        Assert.False(hole.IsEmpty)
        Assert.Equal("H1", hole.Borehole_Data.Single().Borehole_Id)
        Assert.Equal(2, hole.Core_Data.Count)
        ' H1's cores 0-4 and 3-6 overlap, yet the length is their plain sum, 4 + 3 = 7; the
        ' geology below likewise gives 2 + 4 = 6.
        Assert.Equal(7.0, hole.Core_Length)
        Assert.Equal("Elsburg", hole.Stratigraphy_Data.Single().Stratigraphy)
        Assert.Equal(6.0, hole.Stratigraphy_Length)
        Assert.Equal(5.5, hole.Recovery_Length)
        Assert.Equal({"Shale", "Sandstone"}, hole.Geology_Data.Select(Function(g) g.Geology_Lithology))
        Assert.Equal(6.0, hole.Geology_Length)
        Assert.Equal(1.0, hole.Assay_Length)
        Assert.Equal("2g/t", Assay_Item.Clone(hole.Assay_Data.Single()).Assay_Gold_String)
        Assert.Equal({"0", "10"}, hole.Survey_Data.Select(Function(s) s.Depth))
        ' Survey length counts rows, not depth: H1 has two surveys, at 0 and 10.
        Assert.Equal(2, hole.Survey_Length)
    End Sub

    <Fact>
    Public Sub Peak_Grades_Are_Capped_At_Mineral_Max_And_Skip_Nulls()
        Collar("H1")
        Write("Assay", "Borehole_Id|Assay_From|Assay_To|Silver|Gold|Copper|Uranium",
              "H1|0|1|||40|", "H1|1|2|||250|", "H1|2|3|||80|", "H1|3|4|7|0.5||")
        Dim hole As New Borehole_Data("H1")
        ' Copper's 40, 250 and 80 peak at 250, which is capped to 100; uranium has only empty
        ' cells and reads as 0.
        Assert.Equal(100.0, hole.CopperMax)
        Assert.Equal(0.5, hole.GoldMax)
        Assert.Equal(7.0, hole.SilverMax)
        Assert.Equal(0.0, hole.UraniumMax)
    End Sub

    <Fact>
    Public Sub A_Lone_Survey_Row_Without_Depth_Or_Dip_Counts_As_No_Survey()
        Collar("H1")
        Write("Survey", "Borehole_Id|Depth|Dip|Survey_Bearing", "H2|5|-70|10")
        ' H1 has a collar but no survey of its own, so the procedure adds one row of NULLs, which
        ' fills Survey_Data yet adds nothing to the length.
        Dim hole As New Borehole_Data("H1")
        Assert.Single(hole.Survey_Data)
        Assert.Equal(0, hole.Survey_Length)
    End Sub

    <Fact>
    Public Sub An_Unknown_Hole_Is_Empty_And_Has_No_Merged_Rows()
        Collar("H1")
        Write("Core", "Borehole_Id|Core_From|Core_To", "H1|0|4")
        ' H9 has no collar, so no NULL survey row is added, and Core_Data and Merged_Data stay
        ' empty.
        Dim hole As New Borehole_Data("H9")
        Assert.True(hole.IsEmpty)
        Assert.Empty(hole.Core_Data)
        Assert.Empty(hole.Merged_Data)
    End Sub

    <Fact>
    Public Sub A_Callers_Own_Reader_Gives_The_Same_Merged_Rows()
        Collar("H1")
        Write("Core", "Borehole_Id|Core_From|Core_To", "H1|0|10")
        Write("Geology", "Borehole_Id|Geology_From|Geology_To|Lithology", "H1|0|4|Shale", "H1|4|10|Sandstone")
        Dim byId As New Borehole_Data("H1")
        Using connection As New SqlConnection(Database.Connection())
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = "spGetBoreHoleData_Logsheet"
            command.Parameters.AddWithValue("@Borehole_ID", "H1")
            ' The procedure reads only @Borehole_ID, so the extra @DEBUG parameter changes
            ' nothing.
            command.Parameters.AddWithValue("@DEBUG", "0")
            Dim byReader As New Borehole_Data(command.ExecuteReader())
            Dim rows = Function(hole As Borehole_Data) hole.Merged_Data.Select(Function(row) $"{row.Merged_From}-{row.Merged_To} {row.Merged_Lithology}")
            Assert.Equal({"0-4 Shale", "4-10 Sandstone"}, rows(byId))
            Assert.Equal(rows(byId), rows(byReader))
        End Using
    End Sub
End Class
