' Geology_Image_List is a generic List of Geology_Image, a class with no members.
Imports System.Collections.Generic

Public Class Geology_Image_List
    Inherits List(Of Geology_Image)

End Class
Public Class Geology_Image

End Class
