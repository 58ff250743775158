''' <summary>
''' Checks that the lithology and stratigraphy image lists turn a stored picture into an image of
''' the right size and a stored integer into an ARGB colour, and that their Check methods tell an
''' empty cell from a filled one.
''' </summary>
<Collection("SqlServer")>
Public Class ImageListTests
    Inherits StubDatabase

    <Fact>
    Public Sub Lithology_Images_Decode_The_Stored_Picture_And_Colour()
        ' -16776961 is the ARGB value of opaque blue; Coal's empty image cell is NULL, so Coal has
        ' a colour but no image.
        Write("Lithology_Images", "Lithology_Color|Lithology_Name|Lithology_Image", $"-16776961|Shale|{Png(3, 2)}", "-16777216|Coal|")
        Dim images As New Lithology_Image_List
        Assert.Equal(New Size(3, 2), images.Get_Lithology_Image("Shale").Size)
        Assert.Equal(Color.Blue.ToArgb(), images.Get_Lithology_Color("Shale").ToArgb())
        Assert.True(images.Check_Lithology_Image("Shale"))
        Assert.False(images.Check_Lithology_Image("Coal"))
        Assert.True(images.Check_Lithology_Color("Coal"))
        Assert.False(images.Check_Lithology_Image("Granite"))
    End Sub

    <Fact>
    Public Sub Stratigraphy_Images_Decode_The_Stored_Picture_And_Colour()
        ' Here the image column comes first, and Kimberley has neither an image nor a colour.
        Write("Stratigraphy_Images", "Stratigraphy_Image|Stratigraphy_Name|Stratigraphy_Color", $"{Png(4, 5)}|Elsburg|-65536", "|Kimberley|")
        Dim images As New Stratigraphy_Image_List
        Assert.Equal(New Size(4, 5), images.Get_Stratigraphy_Image("Elsburg").Size)
        Assert.Equal(Color.Red.ToArgb(), images.Get_Stratigraphy_Color("Elsburg").ToArgb())
        Assert.True(images.Check_Stratigraphy_Image("Elsburg"))
        Assert.False(images.Check_Stratigraphy_Image("Kimberley"))
        Assert.False(images.Check_Stratigraphy_Color("Kimberley"))
        Assert.False(images.Check_Stratigraphy_Image("Granite"))
    End Sub
End Class
