' Example of a caller of the library: prints one borehole's log-sheet data.
' Usage: LogSheet.exe BOREHOLE_ID, with the database named DatabaseConnection in App.config.
Module Program
    Sub Main(args As String())
        ' args(0) throws IndexOutOfRangeException when the program is started with no argument,
        ' before any database work is done.
        Dim id = args(0)
        ' The ID list is loaded only to print the known names, and Main never checks that id is
        ' among them. Building the list throws if the database cannot be opened.
        Console.WriteLine("Boreholes: " & String.Join(", ", New Borehole_ID_List().Select(Function(item) item.Boreholename)))
        Dim hole As New Borehole_Data(id)
        ' The lines below assume the borehole has data, such as the element at index 0, so they
        ' run only when IsEmpty is False.
        If hole.IsEmpty Then
            Console.WriteLine($"Borehole {id} has no data.")
            Return
        End If

        ' Collar_Combined spans three lines, one for each coordinate.
        Console.WriteLine(hole.Borehole_Data(0).Collar_Combined)
        Console.WriteLine($"Lengths: core {hole.Core_Length}, stratigraphy {hole.Stratigraphy_Length}, recovery {hole.Recovery_Length}, " &
                          $"geology {hole.Geology_Length}, assay {hole.Assay_Length}; surveys {hole.Survey_Length}")
        Console.WriteLine($"Peaks: gold {hole.GoldMax}, silver {hole.SilverMax}, copper {hole.CopperMax}, uranium {hole.UraniumMax}")

        Dim colors As New Mineral_Color_List
        For Each row In hole.Merged_Data
            Console.WriteLine($"{row.Merged_From,6} - {row.Merged_To,-6} {row.Merged_Lithology,-13} {row.Merged_Stratigraphy,-12} " &
                              $"gold {row.Merged_Assay_Gold} ({colors.Get_Color("Gold", row.Merged_Assay_Gold).Name})")
        Next
        ' Distinct and the empty-text filter mean each lithology name is looked up once and blank
        ' names are skipped. The stratigraphy loop below works the same way.
        For Each name In hole.Merged_Data.Select(Function(row) row.Merged_Lithology).Where(Function(text) text <> "").Distinct()
            Console.WriteLine($"Lithology {name}: picture {hole.Lithology_Images.Check_Lithology_Image(name)}")
        Next
        For Each name In hole.Merged_Data.Select(Function(row) row.Merged_Stratigraphy).Where(Function(text) text <> "").Distinct()
            Console.WriteLine($"Stratigraphy {name}: picture {hole.Stratigraphy_Images.Check_Stratigraphy_Image(name)}")
        Next

        ' 0 and Merged_Data.Count - 1 are the first and last indices of the merged rows. With no
        ' rows, the second value is -1.
        For Each row In New Sedimentological_List(hole.Merged_Data, 0, hole.Merged_Data.Count - 1)
            Console.WriteLine($"Unit {row.Unit_No}: base {row.Depth_To_Base_M} m {row.Depth_To_Base_Cm} cm, {row.Lithology}, picture {row.Picture.Width}x{row.Picture.Height}")
        Next
    End Sub
End Module
