''' <summary>
''' Checks how Borehole_Data pushes rows onto the next page. A merged row goes behind an inserted
''' blank row, the other interval lists have Page raised from an index to the end, and Remove_Clones
''' drops the inserted rows. Each test starts from the two-row hole that LoadHole builds.
''' </summary>
<Collection("SqlServer")>
Public Class PageLayoutTests
    Inherits StubDatabase

    ''' <summary>Two rows of each interval type, 0-2 and 2-3, so the merge gives rows 0-2 and 2-3.</summary>
    Private Function LoadHole() As Borehole_Data
        Collar("H1")
        For Each type In {"Core", "Recovery", "Geology", "Assay"}
            Write(type, $"Borehole_Id|{type}_From|{type}_To|Copper|Silver|Gold|Uranium", "H1|0|2||||", "H1|2|3||||")
        Next
        Write("Stratigraphy", "Borehole_Id|Strat_From|Strat_To", "H1|0|2", "H1|2|3")
        Return New Borehole_Data("H1")
    End Function

    ''' <summary>
    ''' The rows are late-bound, so one helper can read Page from the items of any list.
    ''' </summary>
    Private Shared Function Pages(rows As IEnumerable(Of Object)) As Integer()
        Return rows.Select(Function(row) CInt(row.Page)).ToArray()
    End Function

    <Fact>
    Public Sub A_Merged_Row_Moves_To_The_Next_Page_Behind_A_Blank()
        Dim hole = LoadHole()
        hole.To_Next_Page(0, "Merged")
        Assert.Equal(3, hole.Merged_Data.Count)
        Assert.True(hole.Merged_Data(0).Blank)
        ' A blank row is inserted at 0 on page 0; only the pushed 0-2 row goes to page 1, and 2-3
        ' stays on page 0.
        Assert.Equal({0, 1, 0}, Pages(hole.Merged_Data))
        Assert.Equal({0.0, 0.0, 2.0}, hole.Merged_Data.Select(Function(row) row.Merged_From))

        ' On a clone, the clone itself turns blank and the row after it moves.
        hole.Merged_Data(1).Cloned = True
        hole.To_Next_Page(1, "Merged")
        Assert.Equal(3, hole.Merged_Data.Count)
        Assert.True(hole.Merged_Data(1).Blank)
        Assert.False(hole.Merged_Data(1).Cloned)
        Assert.Equal({0, 1, 1}, Pages(hole.Merged_Data))
    End Sub

    <Fact>
    Public Sub The_Other_Types_Move_From_The_Index_To_The_End_And_An_Unknown_Type_Changes_Nothing()
        Dim hole = LoadHole()
        For Each type In {"Core", "Recovery", "Geology", "Assay", "Stratigraphy"}
            hole.To_Next_Page(1, type)
        Next
        hole.To_Next_Page(0, "Survey")
        For Each list As IEnumerable(Of Object) In {hole.Core_Data, hole.Recovery_Data, hole.Geology_Data, hole.Assay_Data, hole.Stratigraphy_Data}
            Assert.Equal({0, 1}, Pages(list))
        Next
        Assert.Equal({0, 0}, Pages(hole.Merged_Data))

        hole.To_Next_Page(0, "Core")
        ' Each row from index 0 on goes up one page, so {0, 1} becomes {1, 2}.
        Assert.Equal({1, 2}, Pages(hole.Core_Data))
        ' The default property reads and writes the Page of Core_Data's items here.
        Assert.Equal(2, hole(1))
        hole(1) = 5
        Assert.Equal(5, hole.Core_Data(1).Page)
    End Sub

    <Fact>
    Public Sub Remove_Clones_Drops_Clones_And_Blanks_Or_Only_Clones_That_Are_Not_Blank()
        Dim hole = LoadHole()
        hole.To_Next_Page(0, "Merged")
        Dim clone = Merged_Item.Clone(hole.Merged_Data(2))
        clone.Cloned = True
        hole.Insert_Merged_Item(3, clone)
        Dim blankClone = Merged_Item.Clone(hole.Merged_Data(2))
        blankClone.Cloned = True
        blankClone.Blank = True
        hole.Insert_Merged_Item(4, blankClone)

        ' The list now holds the blank, 0-2, 2-3, the clone and the blank clone; False drops only
        ' the non-blank clone, which leaves four rows.
        hole.Remove_Clones(False)
        Assert.Equal(4, hole.Merged_Data.Count)
        Assert.DoesNotContain(clone, hole.Merged_Data)
        ' True also drops the blank clone and the blank row that To_Next_Page inserted.
        hole.Remove_Clones(True)
        Assert.Equal({"0-2", "2-3"}, hole.Merged_Data.Select(Function(row) $"{row.Merged_From}-{row.Merged_To}"))
        Assert.All(hole.Merged_Data, Sub(row) Assert.False(row.Blank))
    End Sub
End Class
