''' <summary>
''' Test_Parent yields eleven rows, and row 2 holds "2", "3", "5" and 2.0 in its four fields.
''' </summary>
Public Class TestParentTests
    <Fact>
    Public Sub Test_Parent_Builds_Eleven_Rows_Counting_From_Zero()
        Dim rows As New Borehole.Data.Test_Parent
        Assert.Equal(11, rows.Count)
        Assert.Equal("2", rows(2).Var_1)
        Assert.Equal("3", rows(2).Var_2)
        Assert.Equal("5", rows(2).Var_3)
        Assert.Equal(2.0, rows(2).Var_4)
    End Sub
End Class
