''' <summary>
''' Checks that Borehole_ID_List gives the collar ids in the order of the rows, and that a failed
''' connection throws a fixed message.
''' </summary>
<Collection("SqlServer")>
Public Class BoreholeIdListTests
    Inherits StubDatabase

    <Fact>
    Public Sub Lists_The_Collar_Ids_In_Order()
        Collar("H2", "H1", "H3")
        Dim ids As New Borehole_ID_List
        Assert.Equal({"H2", "H1", "H3"}, ids.Select(Function(id) id.Boreholename))
        Assert.False(ids.IsEmpty)
    End Sub

    <Fact>
    Public Sub Is_Empty_When_The_Collar_Table_Has_No_Rows()
        Dim ids As New Borehole_ID_List
        Assert.True(ids.IsEmpty)
        Assert.Empty(ids)
    End Sub
End Class

<Collection("SqlServer")>
Public Class NoServerTests
    <Fact>
    Public Sub Borehole_ID_List_Throws_When_No_Server_Listens()
        ' Without the StubDatabase base, this test expects the connection to fail and the list to
        ' throw this exact message.
        Dim failure = Assert.Throws(Of Exception)(Function() New Borehole_ID_List)
        Assert.Equal("Could not connect to the database, please check the settings and restart", failure.Message)
    End Sub
End Class
