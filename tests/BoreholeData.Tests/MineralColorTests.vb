''' <summary>
''' Checks how Mineral_Color_List picks a colour for a mineral's value from the rows of
''' Color_Ranges.
''' </summary>
<Collection("SqlServer")>
Public Class MineralColorTests
    Inherits StubDatabase

    <Fact>
    Public Sub Get_Color_Takes_The_Range_Of_The_Value_Or_The_Nearest_End()
        Dim red = Color.Red.ToArgb(), blue = Color.Blue.ToArgb(), green = Color.Lime.ToArgb()
        Write("Color_Ranges", "Mineral|Color|Value_Start|Value_End",
              $"Copper|{Color.Yellow.ToArgb()}|0.5|100", $"Gold|{red}|1|5", $"Gold|{blue}|5|10", $"Gold|{green}|20|30",
              $"Silver|{red}|0|1", $"Silver|{blue}|2|5")
        Dim colors As New Mineral_Color_List
        Assert.Equal(blue, colors.Get_Color("Gold", 7).ToArgb())
        ' 5 ends one gold range and starts the next, and the lower range, red, wins.
        Assert.Equal(red, colors.Get_Color("Gold", 5).ToArgb())
        ' 0.7 lies below every gold range and takes the lowest, and 35 lies above them all and
        ' takes the highest, yet 0 and a value in the 10-20 gap give Transparent.
        Assert.Equal(red, colors.Get_Color("Gold", 0.7).ToArgb())
        Assert.Equal(green, colors.Get_Color("Gold", 35).ToArgb())
        Assert.Equal(Color.Transparent, colors.Get_Color("Gold", 0))
        Assert.Equal(Color.Transparent, colors.Get_Color("Gold", 15))
        Assert.Equal(Color.Transparent, colors.Get_Color("Silver", 1.5))
        Assert.Equal(Color.Transparent, colors.Get_Color("Uranium", 3))
    End Sub

    <Fact>
    Public Sub Get_Color_Is_Empty_Without_Ranges()
        Assert.Equal(Color.Empty, New Mineral_Color_List().Get_Color("Gold", 3))
    End Sub
End Class
