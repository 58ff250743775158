''' <summary>No stand-in listens on the tests' port here, so every connection fails to open.</summary>
<Collection("SqlServer")>
Public Class UnreachableDatabaseTests
    <Fact>
    Public Sub Loads_That_Cannot_Connect_Report_No_Data()
        Assert.True(New Borehole_Data("H1").IsEmpty)
        Assert.Equal(Color.Empty, New Mineral_Color_List().Get_Color("Gold", 3))
    End Sub
End Class
