''' <summary>
''' Enumerations of item, display and graph kinds; each ends with None as its highest value.
''' </summary>
Public Enum Item_Type
    Data = 0
    Graph = 1
    DataGraph = 2
    Profile = 3
    Column = 4
    None = 5
End Enum

Public Enum Display_Type
    Header_Item = 0
    Page_Item = 1
    None = 2
End Enum

Public Enum Graph_Type
    Profile = 0
    Histogram = 1
    Linegraph = 2
    LineHistogram = 3
    None = 4
End Enum
