Imports System.Data.SqlClient
Imports System.Drawing

''' <summary>
''' One logged interval of a drill core. Every constructor starts from the property initializers, so
''' any value not assigned later keeps its zero, empty-string, Rectangle.Empty or False default.
''' </summary>
Public Class Geology_Item

    ''' <summary>
    ''' The initializer runs in every constructor, so each new instance gets its own random
    ''' identifier. The reader constructor never reads an identifier column, so an item loaded twice
    ''' from the same row gets two different values.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Guid As String = Guid.NewGuid.ToString

    ''' <summary>
    ''' Held as a Double, so a depth read from a decimal column becomes the nearest binary value.
    ''' For example, 12.35 is stored as the Double closest to 12.35, not as the exact decimal. Both
    ''' constructors that take input fill this property.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_From As Double = 0

    ''' <summary>
    ''' Nothing in this class keeps Geology_To at or above Geology_From. A row holding 15 in
    ''' Geology_From and 10 in Geology_To loads as it stands, so To minus From gives -5.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_To As Double = 0

    <Section_Type(Item_Type.Data, Graph_Type.None),
    Display_Property(True, Display_Type.Page_Item)>
    Public Property Unit_No As Integer = 0

    ''' <summary>
    ''' Grade and Unit_Grade are separate text properties read from separate columns. Neither one is
    ''' derived from or checked against the other.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Grade As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Bottom_Contact As String = String.Empty

    ''' <summary>
    ''' This is one of four Single properties, along with Pebble_Max_Size, Roundness and
    ''' Mineral_Max_Size. The depths, the bearing angle and the specific gravity use Double instead.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Ssf_Max_Size As Single = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Colour As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Maturity As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Pebble_Max_Size As Single = 0

    ''' <summary>
    ''' Roundness is numeric, while the neighbouring Sorting and Packing properties are text. A
    ''' column feeding Roundness must therefore hold something convertible to a number, or the
    ''' reader constructor throws.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Roundness As Single = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Sorting As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Packing As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Assemblage As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Composition As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Mineral_Type As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Mineral_Max_Size As Single = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Occurence As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Position As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Amount As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Unit_Grade As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Zone As String = String.Empty

    ''' <summary>
    ''' Held as free text and only carried along. No depth or size in this class is scaled or
    ''' converted by it.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Uom As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Core_Bearing_Angle As Double = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Core_Bearing As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Reef As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Reef_Name As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Reef_Color As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Specific_Gravity As Double = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Remarks As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Lithology As String = String.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Geology_Geologist As String = String.Empty

    ''' <summary>
    ''' Page is an Integer like Unit_No, so the reader constructor assigns it under the same
    ''' rounding and overflow rules described there. The same applies to Section, White_Space and
    ''' Margin.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Page As Integer = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(True, Display_Type.Page_Item)> _
    Public Property Section As Integer = 0

    ''' <summary>
    ''' The first Display_Property argument is False here and on the four properties that follow.
    ''' Every property above passes True.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(False, Display_Type.Page_Item)> _
    Public Property Rect As Rectangle = Rectangle.Empty

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(False, Display_Type.Page_Item)> _
    Public Property White_Space As Integer = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(False, Display_Type.Page_Item)> _
    Public Property Margin As Integer = 0

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(False, Display_Type.Page_Item)> _
    Public Property Cloned As Boolean = False

    <Section_Type(Item_Type.Data, Graph_Type.None), _
    Display_Property(False, Display_Type.Page_Item)> _
    Public Property Blank As Boolean = False

    ''' <summary>
    ''' The reader must already be on a row, because the indexer is read directly. This constructor
    ''' neither advances nor closes the reader.
    ''' </summary>
    Public Sub New(ByVal data_reader As SqlDataReader)

        ' Each line has three cases: an absent column gives the default, a NULL gives the default,
        ' and only a present non-NULL value is converted. The existence test must come first,
        ' because the SqlDataReader indexer throws IndexOutOfRangeException for an unknown column
        ' name. The DBNull test is needed because converting DBNull.Value to Double throws
        ' InvalidCastException. For a present column, the indexer is called twice: once for the
        ' test and once for the value.
        If Not data_reader.FieldExists("Geology_From") Then Geology_From = 0 Else If data_reader("Geology_From") Is DBNull.Value Then Geology_From = 0 Else Geology_From = data_reader("Geology_From")
        ' After loading, a depth of 0 can mean a stored zero, a NULL, or no Geology_To column at
        ' all. The three cases end in the same value and cannot be told apart afterwards.
        If Not data_reader.FieldExists("Geology_To") Then Geology_To = 0 Else If data_reader("Geology_To") Is DBNull.Value Then Geology_To = 0 Else Geology_To = data_reader("Geology_To")
        ' Integer conversion from a fractional value rounds to even, so 2.5 becomes 2 and 3.5
        ' becomes 4. A value beyond the Integer range throws OverflowException.
        If Not data_reader.FieldExists("Unit_No") Then Unit_No = 0 Else If data_reader("Unit_No") Is DBNull.Value Then Unit_No = 0 Else Unit_No = data_reader("Unit_No")
        ' Assigning the Object to a String property goes through the Visual Basic runtime
        ' conversion. A numeric column therefore yields its text form; for example, 4 becomes "4".
        ' Only DBNull needed its own branch, because converting it to String throws
        ' InvalidCastException.
        If Not data_reader.FieldExists("Grade") Then Grade = String.Empty Else If data_reader("Grade") Is DBNull.Value Then Grade = String.Empty Else Grade = data_reader("Grade")
        If Not data_reader.FieldExists("Bottom_Contact") Then Bottom_Contact = String.Empty Else If data_reader("Bottom_Contact") Is DBNull.Value Then Bottom_Contact = String.Empty Else Bottom_Contact = data_reader("Bottom_Contact")
        ' A float column arrives as a Double and is narrowed to Single here, losing precision. For
        ' example, 0.1 is kept as the Single nearest to 0.1, which widens back to about
        ' 0.100000001.
        If Not data_reader.FieldExists("Ssf_Max_Size") Then Ssf_Max_Size = 0 Else If data_reader("Ssf_Max_Size") Is DBNull.Value Then Ssf_Max_Size = 0 Else Ssf_Max_Size = data_reader("Ssf_Max_Size")
        If Not data_reader.FieldExists("Colour") Then Colour = String.Empty Else If data_reader("Colour") Is DBNull.Value Then Colour = String.Empty Else Colour = data_reader("Colour")
        If Not data_reader.FieldExists("Maturity") Then Maturity = String.Empty Else If data_reader("Maturity") Is DBNull.Value Then Maturity = String.Empty Else Maturity = data_reader("Maturity")
        If Not data_reader.FieldExists("Pebble_Max_Size") Then Pebble_Max_Size = 0 Else If data_reader("Pebble_Max_Size") Is DBNull.Value Then Pebble_Max_Size = 0 Else Pebble_Max_Size = data_reader("Pebble_Max_Size")
        ' A text column holding a number, such as "0.5", is parsed by the runtime using the
        ' current culture's decimal separator. Text that is not a number throws
        ' InvalidCastException and ends the constructor.
        If Not data_reader.FieldExists("Roundness") Then Roundness = 0 Else If data_reader("Roundness") Is DBNull.Value Then Roundness = 0 Else Roundness = data_reader("Roundness")
        If Not data_reader.FieldExists("Sorting") Then Sorting = String.Empty Else If data_reader("Sorting") Is DBNull.Value Then Sorting = String.Empty Else Sorting = data_reader("Sorting")
        If Not data_reader.FieldExists("Packing") Then Packing = String.Empty Else If data_reader("Packing") Is DBNull.Value Then Packing = String.Empty Else Packing = data_reader("Packing")
        If Not data_reader.FieldExists("Assemblage") Then Assemblage = String.Empty Else If data_reader("Assemblage") Is DBNull.Value Then Assemblage = String.Empty Else Assemblage = data_reader("Assemblage")
        If Not data_reader.FieldExists("Composition") Then Composition = String.Empty Else If data_reader("Composition") Is DBNull.Value Then Composition = String.Empty Else Composition = data_reader("Composition")
        If Not data_reader.FieldExists("Mineral_Type") Then Mineral_Type = String.Empty Else If data_reader("Mineral_Type") Is DBNull.Value Then Mineral_Type = String.Empty Else Mineral_Type = data_reader("Mineral_Type")
        If Not data_reader.FieldExists("Mineral_Max_Size") Then Mineral_Max_Size = 0 Else If data_reader("Mineral_Max_Size") Is DBNull.Value Then Mineral_Max_Size = 0 Else Mineral_Max_Size = data_reader("Mineral_Max_Size")
        If Not data_reader.FieldExists("Occurence") Then Occurence = String.Empty Else If data_reader("Occurence") Is DBNull.Value Then Occurence = String.Empty Else Occurence = data_reader("Occurence")
        If Not data_reader.FieldExists("Position") Then Position = String.Empty Else If data_reader("Position") Is DBNull.Value Then Position = String.Empty Else Position = data_reader("Position")
        If Not data_reader.FieldExists("Amount") Then Amount = String.Empty Else If data_reader("Amount") Is DBNull.Value Then Amount = String.Empty Else Amount = data_reader("Amount")
        If Not data_reader.FieldExists("Unit_Grade") Then Unit_Grade = String.Empty Else If data_reader("Unit_Grade") Is DBNull.Value Then Unit_Grade = String.Empty Else Unit_Grade = data_reader("Unit_Grade")
        If Not data_reader.FieldExists("Zone") Then Zone = String.Empty Else If data_reader("Zone") Is DBNull.Value Then Zone = String.Empty Else Zone = data_reader("Zone")
        If Not data_reader.FieldExists("Geology_Uom") Then Geology_Uom = String.Empty Else If data_reader("Geology_Uom") Is DBNull.Value Then Geology_Uom = String.Empty Else Geology_Uom = data_reader("Geology_Uom")
        ' The angle and the bearing text on the next line come from separate columns. A row can
        ' supply one without the other, and the missing one falls back to its default.
        If Not data_reader.FieldExists("Geology_Core_Bearing_Angle") Then Geology_Core_Bearing_Angle = 0 Else If data_reader("Geology_Core_Bearing_Angle") Is DBNull.Value Then Geology_Core_Bearing_Angle = 0 Else Geology_Core_Bearing_Angle = data_reader("Geology_Core_Bearing_Angle")
        If Not data_reader.FieldExists("Geology_Core_Bearing") Then Geology_Core_Bearing = String.Empty Else If data_reader("Geology_Core_Bearing") Is DBNull.Value Then Geology_Core_Bearing = String.Empty Else Geology_Core_Bearing = data_reader("Geology_Core_Bearing")
        If Not data_reader.FieldExists("Geology_Reef") Then Geology_Reef = String.Empty Else If data_reader("Geology_Reef") Is DBNull.Value Then Geology_Reef = String.Empty Else Geology_Reef = data_reader("Geology_Reef")
        If Not data_reader.FieldExists("Geology_Reef_Name") Then Geology_Reef_Name = String.Empty Else If data_reader("Geology_Reef_Name") Is DBNull.Value Then Geology_Reef_Name = String.Empty Else Geology_Reef_Name = data_reader("Geology_Reef_Name")
        If Not data_reader.FieldExists("Geology_Reef_Color") Then Geology_Reef_Color = String.Empty Else If data_reader("Geology_Reef_Color") Is DBNull.Value Then Geology_Reef_Color = String.Empty Else Geology_Reef_Color = data_reader("Geology_Reef_Color")
        If Not data_reader.FieldExists("Geology_Specific_Gravity") Then Geology_Specific_Gravity = 0 Else If data_reader("Geology_Specific_Gravity") Is DBNull.Value Then Geology_Specific_Gravity = 0 Else Geology_Specific_Gravity = data_reader("Geology_Specific_Gravity")
        If Not data_reader.FieldExists("Geology_Remarks") Then Geology_Remarks = String.Empty Else If data_reader("Geology_Remarks") Is DBNull.Value Then Geology_Remarks = String.Empty Else Geology_Remarks = data_reader("Geology_Remarks")
        ' Lithology and geologist are read from columns named "Lithology" and "Geologist", without
        ' the Geology_ prefix that the properties carry.
        If Not data_reader.FieldExists("Lithology") Then Geology_Lithology = String.Empty Else If data_reader("Lithology") Is DBNull.Value Then Geology_Lithology = String.Empty Else Geology_Lithology = data_reader("Lithology")
        If Not data_reader.FieldExists("Geologist") Then Geology_Geologist = String.Empty Else If data_reader("Geologist") Is DBNull.Value Then Geology_Geologist = String.Empty Else Geology_Geologist = data_reader("Geologist")
        ' Page and Section both become 0 when their columns are absent or NULL. A loaded item with
        ' both at 0 may simply come from a row that carried no layout columns.
        If Not data_reader.FieldExists("Page") Then Page = 0 Else If data_reader("Page") Is DBNull.Value Then Page = 0 Else Page = data_reader("Page")
        If Not data_reader.FieldExists("Section") Then Section = 0 Else If data_reader("Section") Is DBNull.Value Then Section = 0 Else Section = data_reader("Section")
        ' The column is named "Rectangle", not "Rect". CType here unboxes, so the value must
        ' already be a Rectangle; any other type throws InvalidCastException. New Rectangle is all
        ' zero, which is the same as the Rectangle.Empty initializer.
        If Not data_reader.FieldExists("Rectangle") Then Rect = New Rectangle Else If data_reader("Rectangle") Is DBNull.Value Then Rect = New Rectangle Else Rect = CType(data_reader("Rectangle"), Rectangle)
        ' White_Space and Margin use the same Integer conversion as Page. A column holding 7.5 is
        ' stored as 8, because rounding goes to the even neighbour.
        If Not data_reader.FieldExists("White_Space") Then White_Space = 0 Else If data_reader("White_Space") Is DBNull.Value Then White_Space = 0 Else White_Space = data_reader("White_Space")
        If Not data_reader.FieldExists("Margin") Then Margin = 0 Else If data_reader("Margin") Is DBNull.Value Then Margin = 0 Else Margin = data_reader("Margin")
        ' A nonzero numeric value converts to True and zero converts to False, the same as a bit
        ' column.
        If Not data_reader.FieldExists("Cloned") Then Cloned = False Else If data_reader("Cloned") Is DBNull.Value Then Cloned = False Else Cloned = data_reader("Cloned")
        ' Blank follows the same Boolean conversion as Cloned. Text such as "True", "False" or a
        ' number also converts, while any other text throws InvalidCastException.
        If Not data_reader.FieldExists("Blank") Then Blank = False Else If data_reader("Blank") Is DBNull.Value Then Blank = False Else Blank = data_reader("Blank")

    End Sub

    ''' <summary>
    ''' This constructor copies only the depths, core bearing, geologist, lithology, reef fields,
    ''' remarks, specific gravity and unit of measure. Unit number, grades, contact, colour, grain
    ''' and mineral fields, page, section, layout values and the Blank flag keep their initializer
    ''' defaults. Cloned stays False unless the caller sets it.
    ''' </summary>
    Private Sub New(ByVal Orriginal_Geology_Item As Geology_Item)
        ' The property initializers have already run before this line, so Geology_Guid already
        ' holds a new value. None of the assignments below touch it.
        Geology_From = Orriginal_Geology_Item.Geology_From
        Geology_To = Orriginal_Geology_Item.Geology_To
        ' The bearing text and its angle are copied together, so a clone keeps both parts of the
        ' reading.
        Geology_Core_Bearing = Orriginal_Geology_Item.Geology_Core_Bearing
        Geology_Core_Bearing_Angle = Orriginal_Geology_Item.Geology_Core_Bearing_Angle
        ' The copied String properties refer to the same string instances as the original. Strings
        ' cannot be changed in place, so a later assignment on either item replaces its own value
        ' and leaves the other item's text as it was.
        Geology_Geologist = Orriginal_Geology_Item.Geology_Geologist
        Geology_Lithology = Orriginal_Geology_Item.Geology_Lithology
        ' All three reef properties are copied, so a clone keeps the reef identity, name and
        ' colour of the original interval.
        Geology_Reef = Orriginal_Geology_Item.Geology_Reef
        Geology_Reef_Color = Orriginal_Geology_Item.Geology_Reef_Color
        Geology_Reef_Name = Orriginal_Geology_Item.Geology_Reef_Name
        Geology_Remarks = Orriginal_Geology_Item.Geology_Remarks
        ' Specific gravity and the unit of measure are copied as values. A clone keeps the same
        ' numbers and unit text, but not the grain or mineral measurements.
        Geology_Specific_Gravity = Orriginal_Geology_Item.Geology_Specific_Gravity
        Geology_Uom = Orriginal_Geology_Item.Geology_Uom
    End Sub

    ''' <summary>
    ''' The result has a new Geology_Guid from the initializer, so it never shares an identifier
    ''' with the original. A Nothing argument throws NullReferenceException when the constructor
    ''' reads its first property.
    ''' </summary>
    Public Shared Function Clone(ByVal Orriginal_Geology_Item As Geology_Item) As Geology_Item
        ' The copying constructor is Private, so this Shared function is the only way code outside
        ' the class can make such a partial copy. Callers who need the skipped fields must set
        ' them on the returned item.
        Return New Geology_Item(Orriginal_Geology_Item)
    End Function

    ''' <summary>
    ''' Leaves every property at its initializer default, including a fresh Geology_Guid.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Replaces the identifier, and the previous value is not kept anywhere in this class.
    ''' Guid.ToString uses the "D" format: 32 hex digits in five hyphen-separated groups, 36
    ''' characters in all.
    ''' </summary>
    Public Sub Gen_New_Guid()
        ' Nothing in this class writes the identifier back to the reader's data source, so the new
        ' value exists only on this instance. Anything that still holds the old string will no
        ' longer match this item.
        Geology_Guid = Guid.NewGuid.ToString
    End Sub

End Class
