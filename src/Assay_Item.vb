' Holds one assay interval from a borehole: its depth range, silver, gold, copper and uranium
' grades, a unit of measure, reef code, name and colour, plus layout state such as page, rectangle
' and the clone and blank flags. Each displayable property carries Section_Type and
' Display_Property attributes, metadata that tags it with an item kind, a graph kind and a display
' setting. An instance is filled from the current row of a SqlDataReader, copied through the
' shared Clone function, or left at defaults by the parameterless constructor. Gen_New_Guid
' replaces the identifier assigned at creation.
Imports System.Drawing
Imports System.Data.sqlclient
Public Class Assay_Item

#Region "Private Variables"
    ''' <summary>
    ''' The initializer runs before every constructor body, so each instance, clones included,
    ''' starts with its own new value; Gen_New_Guid is the only other place that writes it.
    ''' </summary>
    Dim _assay_guid As String = System.Guid.NewGuid.ToString
    Dim _assay_from As Double = 0.0
    Dim _assay_to As Double = 0.0
    Dim _assay_silver As Double = 0.0
    Dim _assay_gold As Double = 0.0
    Dim _assay_copper As Double = 0.0
    Dim _assay_uranium As Double = 0.0
    ''' <summary>
    ''' Appended with no separator to each grade in the _String properties, so an empty value leaves
    ''' just the number.
    ''' </summary>
    Dim _assay_uom As String = String.Empty
    Dim _assay_reef As String = String.Empty
    Dim _assay_reef_name As String = String.Empty
    Dim _assay_reef_color As String = String.Empty
    Dim _page As Integer = 0
    Dim _section As Integer = 0
    ''' <summary>
    ''' Stays Rectangle.Empty until a caller assigns Rect; neither the reader constructor nor the
    ''' clone sets it.
    ''' </summary>
    Dim _rectangle As Rectangle = Rectangle.Empty
    Dim _white_space As Integer = 0
    Dim _margin As Integer = 0
    Dim _cloned As Boolean = False
    Dim _blank As Boolean = False
#End Region

    ''' <summary>
    ''' The depth bounds are tagged as Profile items and marked True for display, unlike the raw
    ''' grade values below.
    ''' </summary>
    <Section_Type(Item_Type.Profile, Graph_Type.Profile), _
    Display_Property(True, Display_Type.Page_Item)> Public Property Assay_From() As Double
        Get
            Return _assay_from
        End Get
        Set(ByVal value As Double)
            _assay_from = value
        End Set
    End Property

    <Section_Type(Item_Type.Profile, Graph_Type.Profile), _
Display_Property(True, Display_Type.Page_Item)> Public Property Assay_To() As Double
        Get
            Return _assay_to
        End Get
        Set(ByVal value As Double)
            _assay_to = value
        End Set
    End Property

    ''' <summary>
    ''' The raw grade doubles are tagged as LineHistogram graph items with display False, while the
    ''' matching _String properties further down are tagged as Data with display True.
    ''' </summary>
    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram), _
Display_Property(False, Display_Type.Page_Item)> Public Property Assay_Silver() As Double
        Get
            Return _assay_silver
        End Get
        Set(ByVal value As Double)
            _assay_silver = value
        End Set
    End Property

    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram), _
Display_Property(False, Display_Type.Page_Item)> Public Property Assay_Gold() As Double
        Get
            Return _assay_gold
        End Get
        Set(ByVal value As Double)
            _assay_gold = value
        End Set
    End Property

    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram), _
Display_Property(False, Display_Type.Page_Item)> Public Property Assay_Copper() As Double
        Get
            Return _assay_copper
        End Get
        Set(ByVal value As Double)
            _assay_copper = value
        End Set
    End Property

    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram), _
Display_Property(False, Display_Type.Page_Item)> Public Property Assay_Uranium() As Double
        Get
            Return _assay_uranium
        End Get
        Set(ByVal value As Double)
            _assay_uranium = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Assay_Silver_String() As String
        Get
            ' Built from the current culture's number format plus the unit, so a silver value of
            ' 12.5 with unit "g/t" gives "12.5g/t", or "12,5g/t" under a culture that uses a comma
            ' separator.
            Return _assay_silver.ToString & _assay_uom
        End Get
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Assay_Gold_String() As String
        Get
            Return _assay_gold.ToString & _assay_uom
        End Get
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Assay_Copper_String() As String
        Get
            Return _assay_copper.ToString & _assay_uom
        End Get
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Assay_Uranium_String() As String
        Get
            Return _assay_uranium.ToString & _assay_uom
        End Get
    End Property

    ''' <summary>
    ''' The only public property here with no attributes, so attribute-based code sees the unit only
    ''' through the _String properties.
    ''' </summary>
    Public Property Assay_UOM() As String
        Get
            Return _assay_uom
        End Get
        Set(ByVal value As String)
            _assay_uom = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public Property Assay_Reef() As String
        Get
            Return _assay_reef
        End Get
        Set(ByVal value As String)
            _assay_reef = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public Property Assay_Reef_Name() As String
        Get
            Return _assay_reef_name
        End Get
        Set(ByVal value As String)
            _assay_reef_name = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(True, Display_Type.Page_Item)> Public Property Assay_Reef_Color() As String
        Get
            Return _assay_reef_color
        End Get
        Set(ByVal value As String)
            _assay_reef_color = value
        End Set
    End Property

    ''' <summary>
    ''' Page, Rect, Cloned and Blank use Display_Type.None and hold layout state; none of them is
    ''' read from the database or copied by Clone.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(False, Display_Type.None)> Public Property Page() As Integer
        Get
            Return _page
        End Get
        Set(ByVal value As Integer)
            _page = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(False, Display_Type.None)> Public Property Rect() As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(False, Display_Type.None)> Public Property Cloned() As Boolean
        Get
            Return _cloned
        End Get
        Set(ByVal value As Boolean)
            _cloned = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None), _
Display_Property(False, Display_Type.None)> Public Property Blank() As Boolean
        Get
            Return _blank
        End Get
        Set(ByVal value As Boolean)
            _blank = value
        End Set
    End Property


    ''' <summary>
    ''' Reads the row the reader is currently positioned on, so Read must already have returned
    ''' True. The column names differ from the property names for the grades and unit: Silver, Gold,
    ''' Copper, Uranium and UOM. Each field follows the same rule: an absent column or a DBNull
    ''' value gives 0.0 or an empty string, otherwise the value is converted with CDbl or CStr.
    ''' </summary>
    Public Sub New(ByVal data_reader As SqlDataReader)

        ' The existence check comes first because indexing a SqlDataReader by a column name it
        ' does not have throws an IndexOutOfRangeException.
        If data_reader.FieldExists("Assay_From") = False Then
            _assay_from = 0.0
        Else
            If data_reader.Item("Assay_From") Is DBNull.Value Then
                _assay_from = 0.0
            Else
                ' CDbl accepts any numeric column type and numeric text; a value that cannot be
                ' converted throws an InvalidCastException and the constructor fails.
                _assay_from = CDbl(data_reader.Item("Assay_From"))
            End If
        End If

        If data_reader.FieldExists("Assay_To") = False Then
            _assay_to = 0.0
        Else
            If data_reader.Item("Assay_To") Is DBNull.Value Then
                _assay_to = 0.0
            Else
                _assay_to = CDbl(data_reader.Item("Assay_To"))
            End If
        End If

        If data_reader.FieldExists("Silver") = False Then
            _assay_silver = 0.0
        Else
            If data_reader.Item("Silver") Is DBNull.Value Then
                _assay_silver = 0.0
            Else
                _assay_silver = CDbl(data_reader.Item("Silver"))
            End If
        End If

        If data_reader.FieldExists("Gold") = False Then
            _assay_gold = 0.0
        Else
            If data_reader.Item("Gold") Is DBNull.Value Then
                _assay_gold = 0.0
            Else
                _assay_gold = CDbl(data_reader.Item("Gold"))
            End If
        End If

        If data_reader.FieldExists("Copper") = False Then
            _assay_copper = 0.0
        Else
            If data_reader.Item("Copper") Is DBNull.Value Then
                _assay_copper = 0.0
            Else
                _assay_copper = CDbl(data_reader.Item("Copper"))
            End If
        End If

        If data_reader.FieldExists("Uranium") = False Then
            _assay_uranium = 0.0
        Else
            If data_reader.Item("Uranium") Is DBNull.Value Then
                _assay_uranium = 0.0
            Else
                _assay_uranium = CDbl(data_reader.Item("Uranium"))
            End If
        End If

        ' An absent or null unit leaves the grade strings as bare numbers, for example "3.2"
        ' instead of "3.2g/t".
        If data_reader.FieldExists("UOM") = False Then
            _assay_uom = String.Empty
        Else
            If data_reader.Item("UOM") Is DBNull.Value Then
                _assay_uom = String.Empty
            Else
                _assay_uom = CStr(data_reader.Item("UOM"))
            End If
        End If

        If data_reader.FieldExists("Assay_Reef") = False Then
            _assay_reef = String.Empty
        Else
            If data_reader.Item("Assay_Reef") Is DBNull.Value Then
                _assay_reef = String.Empty
            Else
                _assay_reef = CStr(data_reader.Item("Assay_Reef"))
            End If
        End If

        If data_reader.FieldExists("Assay_Reef_Name") = False Then
            _assay_reef_name = String.Empty
        Else
            If data_reader.Item("Assay_Reef_Name") Is DBNull.Value Then
                _assay_reef_name = String.Empty
            Else
                _assay_reef_name = CStr(data_reader.Item("Assay_Reef_Name"))
            End If
        End If

        If data_reader.FieldExists("Assay_Reef_Color") = False Then
            _assay_reef_color = String.Empty
        Else
            If data_reader.Item("Assay_Reef_Color") Is DBNull.Value Then
                _assay_reef_color = String.Empty
            Else
                _assay_reef_color = CStr(data_reader.Item("Assay_Reef_Color"))
            End If
        End If

    End Sub

    ' Create a clone from an orriginal assay item
    Private Sub New(ByVal Orriginal_Assay_Item As Assay_Item)
        ' Copies only the depth, reef, grade and unit of measure values. Page, rectangle and the
        ' Cloned and Blank flags keep their defaults, and the field initializer gives the copy its
        ' own new guid rather than the original's.
        _assay_from = Orriginal_Assay_Item.Assay_From
        _assay_to = Orriginal_Assay_Item.Assay_To
        _assay_reef = Orriginal_Assay_Item.Assay_Reef
        _assay_reef_color = Orriginal_Assay_Item.Assay_Reef_Color
        _assay_reef_name = Orriginal_Assay_Item.Assay_Reef_Name
        _assay_copper = Orriginal_Assay_Item.Assay_Copper
        _assay_gold = Orriginal_Assay_Item.Assay_Gold
        _assay_silver = Orriginal_Assay_Item.Assay_Silver
        _assay_uranium = Orriginal_Assay_Item.Assay_Uranium
        _assay_uom = Orriginal_Assay_Item.Assay_UOM
    End Sub

    ' Create a clone from orriginal assay item
    Public Shared Function Clone(ByVal Orriginal_Assay_Item As Borehole.Data.Assay_Item) As Borehole.Data.Assay_Item
        ' Works because the private copy constructor is reachable from inside the class. The copy
        ' comes back with Cloned still False, so a caller that relies on that flag must set it
        ' itself. Passing Nothing fails with a NullReferenceException in the copy constructor.
        Return New Borehole.Data.Assay_Item(Orriginal_Assay_Item)
    End Function

    ''' <summary>
    ''' Leaves every grade and depth at 0.0 and every text at empty, with only a new guid set by the
    ''' initializer.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gives an existing instance a fresh identifier without changing any of its data.
    ''' </summary>
    Public Sub Gen_New_Guid()
        _assay_guid = System.Guid.NewGuid.ToString
    End Sub

End Class
