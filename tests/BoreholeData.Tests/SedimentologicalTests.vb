''' <summary>
''' Checks that a log built from merged borehole data over 1-40 m keeps the units in range and draws
''' pictures, base depths, observer, core size and pebble sizes from them.
''' </summary>
<Collection("SqlServer")>
Public Class SedimentologicalTests
    Inherits StubDatabase

    <Fact>
    Public Sub Builds_A_Log_Row_Per_Merged_Row_In_The_Range()
        ' Thirteen geology units, 0-1 to 12-12.5; pebble sizes 13 down to 2, and 5 again at the base.
        Collar("H1")
        Write("Geology", "Borehole_Id|Geology_From|Geology_To|Unit_No|Lithology|Geologist|Pebble_Max_Size",
              Enumerable.Range(0, 12).Select(Function(i) $"H1|{i}|{i + 1}|{i}|{If(i = 1, "Sandstone", "Shale")}|J. Mokoena|{13 - i}").
              Concat({"H1|12|12.5|12|Shale|A. Naidoo|5"}).ToArray())
        Write("Core", "Borehole_Id|Core_From|Core_To|Core_Size", "H1|0|12|63.5", "H1|12|12.5|47.6")
        Write("Lithology_Images", "Lithology_Name|Lithology_Image", $"Sandstone|{Png(4, 4)}")
        Dim hole As New Borehole_Data("H1")

        ' Starting at 1 m drops unit 0 (0-1 m), so the first row is unit 1, with its base at 2 m 0
        ' cm.
        Dim log As New Sedimentological_List(hole.Merged_Data, 1, 40)
        Assert.Equal(Enumerable.Range(1, 12), log.Select(Function(row) row.Unit_No))
        Assert.Equal(New Size(4, 4), log(0).Picture.Size)
        Assert.Equal(New Size(200, 200), log(1).Picture.Size)
        Assert.Equal(2, log(0).Depth_To_Base_M)
        Assert.Equal(0, log(0).Depth_To_Base_Cm)
        Assert.Equal(12, log.Last().Depth_To_Base_M)
        Assert.Equal(50, log.Last().Depth_To_Base_Cm)
        Assert.Equal("A. Naidoo", log.Observer)
        Assert.Equal("47.6", log.Core_Size)
        ' From sizes 12 down to 2 plus 5, the ten values 2 to 11 in ascending order are expected.
        Assert.Equal(Enumerable.Range(2, 10).Select(Function(size) CSng(size)), log.Top_10_Pebble_Sizes)
    End Sub
End Class
