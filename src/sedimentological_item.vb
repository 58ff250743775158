' Builds the rows and header of a sedimentological log from merged borehole items.
' Sedimentological_List walks an inclusive index range of a Merged_Item list. For each item it
' gets a lithology picture from a Lithology_Image_List and wraps the item and picture in a
' Sedimentological_Item, which copies the item's fields and splits its base depth into whole
' metres and centimetres. During the same pass the list takes the geologist and core size from the
' items and collects distinct pebble sizes, which it sorts and trims to ten after the loop. The
' other header values are plain properties that keep their defaults unless a caller sets them.
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing

''' <summary>
''' Each value is a snapshot taken in the constructor, so later changes to the Merged_Item are not
''' reflected. Each setter replaces one value with no cross-checks.
''' </summary>
Public Class Sedimentological_Item
    Dim _unit_no As Integer = 0
    Dim _picture As Bitmap = Nothing
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Unit_No() As Integer
        Get
            Return _unit_no
        End Get
        Set(ByVal value As Integer)
            _unit_no = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor never leaves this Nothing, but the setter accepts Nothing.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Picture() As Bitmap
        Get
            Return _picture
        End Get
        Set(ByVal value As Bitmap)
            _picture = value
        End Set
    End Property
    ''' <summary>
    ''' The base depth is held as two integers, whole metres and the remaining centimetres, both
    ''' derived from Merged_To in the constructor.
    ''' </summary>
    Dim _depth_to_base_m As Integer = 0
    Dim _depth_to_base_cm As Integer = 0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Depth_To_Base_M() As Integer
        Get
            Return _depth_to_base_m
        End Get
        Set(ByVal value As Integer)
            _depth_to_base_m = value
        End Set
    End Property
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Depth_To_Base_Cm() As Integer
        Get
            Return _depth_to_base_cm
        End Get
        Set(ByVal value As Integer)
            _depth_to_base_cm = value
        End Set
    End Property
    Dim _strat_designation As String = String.Empty
    ''' <summary>
    ''' Taken from Merged_Stratigraphy_No, while Strat_Type below takes Merged_Stratigraphy.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Strat_Designation() As String
        Get
            Return _strat_designation
        End Get
        Set(ByVal value As String)
            _strat_designation = value
        End Set
    End Property
    Dim _lithology As String = String.Empty
    ''' <summary>
    ''' Copied from Merged_Lithology, the same text the list uses to look up this item's picture.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Lithology() As String
        Get
            Return _lithology
        End Get
        Set(ByVal value As String)
            _lithology = value
        End Set
    End Property
    Dim _cba As Double = 0.0
    ''' <summary>
    ''' Copied from Merged_Geology_Core_Bearing_Angle.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Cba() As Double
        Get
            Return _cba
        End Get
        Set(ByVal value As Double)
            _cba = value
        End Set
    End Property
    Dim _true_thickness As Double = 0.0
    ''' <summary>
    ''' The constructor does not assign this field, so it stays 0.0 until set through the property.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property True_Thickness() As Double
        Get
            Return _true_thickness
        End Get
        Set(ByVal value As Double)
            _true_thickness = value
        End Set
    End Property
    Dim _strat_type As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Strat_Type() As String
        Get
            Return _strat_type
        End Get
        Set(ByVal value As String)
            _strat_type = value
        End Set
    End Property
    Dim _grade As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Grade() As String
        Get
            Return _grade
        End Get
        Set(ByVal value As String)
            _grade = value
        End Set
    End Property
    Dim _bottom_contact As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Bottom_Contact() As String
        Get
            Return _bottom_contact
        End Get
        Set(ByVal value As String)
            _bottom_contact = value
        End Set
    End Property
    Dim _ssf_max_size As Single = 0.0
    ''' <summary>
    ''' Ssf_Max_Size, Pebble_Max_Size and Mineral_Max_Size are Single values copied unchanged from
    ''' the merged item.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Ssf_Max_Size() As Single
        Get
            Return _ssf_max_size
        End Get
        Set(ByVal value As Single)
            _ssf_max_size = value
        End Set
    End Property
    Dim _colour As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Colour() As String
        Get
            Return _colour
        End Get
        Set(ByVal value As String)
            _colour = value
        End Set
    End Property
    Dim _maturity As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Maturity() As String
        Get
            Return _maturity
        End Get
        Set(ByVal value As String)
            _maturity = value
        End Set
    End Property
    Dim _pebble_max_size As Single = 0.0
    ''' <summary>
    ''' This is the same value the list adds to Top_10_Pebble_Sizes when it builds its rows.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Pebble_Max_Size() As Single
        Get
            Return _pebble_max_size
        End Get
        Set(ByVal value As Single)
            _pebble_max_size = value
        End Set
    End Property
    Dim _roundness As Single = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Roundness() As Single
        Get
            Return _roundness
        End Get
        Set(ByVal value As Single)
            _roundness = value
        End Set
    End Property
    Dim _packing As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Packing() As String
        Get
            Return _packing
        End Get
        Set(ByVal value As String)
            _packing = value
        End Set
    End Property
    Dim _assemblage As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Assemblage() As String
        Get
            Return _assemblage
        End Get
        Set(ByVal value As String)
            _assemblage = value
        End Set
    End Property
    Dim _composition As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Composition() As String
        Get
            Return _composition
        End Get
        Set(ByVal value As String)
            _composition = value
        End Set
    End Property
    Dim _mineral_type As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Mineral_Type() As String
        Get
            Return _mineral_type
        End Get
        Set(ByVal value As String)
            _mineral_type = value
        End Set
    End Property
    Dim _mineral_max_size As Single = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Mineral_Max_Size() As Single
        Get
            Return _mineral_max_size
        End Get
        Set(ByVal value As Single)
            _mineral_max_size = value
        End Set
    End Property
    Dim _position As String = String.Empty
    ''' <summary>
    ''' The item's own Position, copied from the merged item; it is separate from the list's
    ''' Position header.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Position() As String
        Get
            Return _position
        End Get
        Set(ByVal value As String)
            _position = value
        End Set
    End Property
    Dim _amount As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Amount() As String
        Get
            Return _amount
        End Get
        Set(ByVal value As String)
            _amount = value
        End Set
    End Property
    Dim _zone As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Zone() As String
        Get
            Return _zone
        End Get
        Set(ByVal value As String)
            _zone = value
        End Set
    End Property
    Dim _remarks As String = String.Empty
    ''' <summary>
    ''' Filled from Merged_Geology_Remarks.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Remarks() As String
        Get
            Return _remarks
        End Get
        Set(ByVal value As String)
            _remarks = value
        End Set
    End Property

    ''' <summary>
    ''' item must not be Nothing: its first use, item.Unit_No, raises NullReferenceException
    ''' otherwise.
    ''' </summary>
    Public Sub New(ByVal item As Merged_Item, ByVal picture As Bitmap)
        _unit_no = item.Unit_No
        _picture = picture
        ' Any item built with a Nothing picture gets a blank 200 by 200 bitmap, so Picture returns
        ' a bitmap rather than Nothing.
        If _picture Is Nothing Then
            _picture = New System.Drawing.Bitmap(200, 200)
        End If
        ' The metres are split on the text of Merged_To.
        If item.Merged_To.ToString.IndexOf(".") <> -1 Then
            ' For the text "12.345" the metres are "12", and the centimetres in the next step are
            ' 34.5, which CType rounds to the even 34; 12.355 gives 35.5, which rounds to 36. A
            ' negative depth such as -12.35 gives -12 m and -35 cm, because Mod keeps the sign of
            ' the dividend.
            _depth_to_base_m = Convert.ToInt32(item.Merged_To.ToString.Substring(0, item.Merged_To.ToString.IndexOf(".")))
            ' Centimetres are the fractional part times 100: 12.35 gives 35 and 12.5 gives 50.
            _depth_to_base_cm = CType((CDec(item.Merged_To) Mod 1) * 100, Integer)
        Else
            ' With no "." in the text the whole value is metres and _depth_to_base_cm keeps its
            ' initial 0, so "12" gives 12 m 0 cm.
            _depth_to_base_m = Convert.ToInt32(item.Merged_To.ToString)
        End If
        ' The remaining fields are copied one-to-one; only the source names differ where the
        ' merged item uses a Merged_ prefix.
        _strat_designation = item.Merged_Stratigraphy_No
        _lithology = item.Merged_Lithology
        _cba = item.Merged_Geology_Core_Bearing_Angle
        _strat_type = item.Merged_Stratigraphy
        _grade = item.Grade
        _bottom_contact = item.Bottom_Contact
        _ssf_max_size = item.SSF_Max_Size
        _colour = item.Colour
        _maturity = item.Maturity
        _pebble_max_size = item.Pebble_Max_Size
        _roundness = item.Roundness
        _packing = item.Packing
        _assemblage = item.Assemblage
        _composition = item.Composition
        _mineral_type = item.Mineral_Type
        _mineral_max_size = item.Mineral_Max_Size
        _position = item.Position
        _amount = item.Amount
        _zone = item.Zone
        _remarks = item.Merged_Geology_Remarks
    End Sub
End Class
''' <summary>
''' Holds the log rows plus header values. Only the constructor fills it, though Add is still open
''' to callers as on any List.
''' </summary>
Public Class Sedimentological_List
    Inherits Generic.List(Of Sedimentological_Item)
    Dim _borehole_id As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Borehole_Id() As String
        Get
            Return _borehole_id
        End Get
        Set(ByVal value As String)
            _borehole_id = value
        End Set
    End Property
    Dim _mine As String = "FENDEFEN"
    ''' <summary>
    ''' Mine has a fixed non-empty default that stays unless a caller sets it, while every other
    ''' header string starts empty.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Mine() As String
        Get
            Return _mine
        End Get
        Set(ByVal value As String)
            _mine = value
        End Set
    End Property
    Dim _observer As String = String.Empty
    ''' <summary>
    ''' The constructor overwrites Observer and Core_Size for every row it processes. They end as
    ''' the last row's Merged_Geologist and Merged_Core_Size, or stay empty when the range adds no
    ''' rows.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Observer() As String
        Get
            Return _observer
        End Get
        Set(ByVal value As String)
            _observer = value
        End Set
    End Property
    Dim _surface_borehole As Boolean = False
    ''' <summary>
    ''' The constructor never assigns Borehole_Id, Surface_Borehole, the collar coordinates,
    ''' From_Unit, To_Unit, Borehole_Date, Locality, Position, Azimuth or Drilled_By. They keep
    ''' their defaults until a caller sets them.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Surface_Borehole() As Boolean
        Get
            Return _surface_borehole
        End Get
        Set(ByVal value As Boolean)
            _surface_borehole = value
        End Set
    End Property
    Dim _collar_x As Double = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Collar_X() As Double
        Get
            Return _collar_x
        End Get
        Set(ByVal value As Double)
            _collar_x = value
        End Set
    End Property
    Dim _collar_y As Double = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Collar_Y() As Double
        Get
            Return _collar_y
        End Get
        Set(ByVal value As Double)
            _collar_y = value
        End Set
    End Property
    Dim _collar_z As Double = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Collar_Z() As Double
        Get
            Return _collar_z
        End Get
        Set(ByVal value As Double)
            _collar_z = value
        End Set
    End Property
    Dim _top_10_pebble_sizes As New Generic.List(Of Single)
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Top_10_Pebble_Sizes() As Generic.List(Of Single)
        Get
            ' The getter returns the live list, so a caller that adds to it changes this object's
            ' data.
            Return _top_10_pebble_sizes
        End Get
        Set(ByVal value As Generic.List(Of Single))
            _top_10_pebble_sizes = value
        End Set
    End Property
    Dim _average_pebble_size As Single = 0.0
    ''' <summary>
    ''' Not derived from Top_10_Pebble_Sizes or the rows; it holds whatever a caller assigns, 0.0 by
    ''' default.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Average_Pebble_Size() As Single
        Get
            Return _average_pebble_size
        End Get
        Set(ByVal value As Single)
            _average_pebble_size = value
        End Set
    End Property
    Dim _from_unit As Single = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property From_Unit() As Single
        Get
            Return _from_unit
        End Get
        Set(ByVal value As Single)
            _from_unit = value
        End Set
    End Property
    Dim _to_unit As Single = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property To_Unit() As Single
        Get
            Return _to_unit
        End Get
        Set(ByVal value As Single)
            _to_unit = value
        End Set
    End Property
    Dim _date As String = String.Empty
    ''' <summary>
    ''' Stored as text rather than a DateTime, so no parsing or format is applied here.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Borehole_Date() As String
        Get
            Return _date
        End Get
        Set(ByVal value As String)
            _date = value
        End Set
    End Property
    Dim _locality As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Locality() As String
        Get
            Return _locality
        End Get
        Set(ByVal value As String)
            _locality = value
        End Set
    End Property
    Dim _position As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Position() As String
        Get
            Return _position
        End Get
        Set(ByVal value As String)
            _position = value
        End Set
    End Property
    Dim _azimuth As Single = 0.0
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Azimuth() As Single
        Get
            Return _azimuth
        End Get
        Set(ByVal value As Single)
            _azimuth = value
        End Set
    End Property
    Dim _core_size As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Core_Size() As String
        Get
            Return _core_size
        End Get
        Set(ByVal value As String)
            _core_size = value
        End Set
    End Property
    Dim _drilled_by As String = String.Empty
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Drilled_By() As String
        Get
            Return _drilled_by
        End Get
        Set(ByVal value As String)
            _drilled_by = value
        End Set
    End Property
    ''' <summary>
    ''' Both indexes are inclusive. The check below stops at the end of the list, an end below the
    ''' start adds no rows, and a negative start raises ArgumentOutOfRangeException at list.Item.
    ''' With 5 items, a range of 3 to 8 adds items 3 and 4.
    ''' </summary>
    Public Sub New(ByVal list As System.Collections.Generic.List(Of Merged_Item), ByVal start_index As Integer, ByVal end_index As Integer)
        For k As Integer = start_index To end_index
            If k >= list.Count Then
                Exit For
            End If
            Dim picture As Bitmap = Nothing
            ' A new Lithology_Image_List is constructed for every row. The picture it returns for
            ' the row's Merged_Lithology goes to the item, which substitutes a blank bitmap when
            ' it is Nothing.
            Dim image_list As New Lithology_Image_List
            picture = image_list.Get_Lithology_Image(list.Item(k).Merged_Lithology)
            Me.Add(New Sedimentological_Item(list.Item(k), picture))
            _observer = list.Item(k).Merged_Geologist
            _core_size = list.Item(k).Merged_Core_Size
            ' Contains compares Single values exactly, so only identical sizes are merged, and a
            ' size of 0 counts like any other value.
            If Not Me.Top_10_Pebble_Sizes.Contains(list.Item(k).Pebble_Max_Size) Then
                Me.Top_10_Pebble_Sizes.Add(list.Item(k).Pebble_Max_Size)
            End If
        Next
        ' Sort is ascending, so the trim below keeps the ten smallest distinct sizes: from sizes 1
        ' to 12 it keeps 1 to 10.
        Top_10_Pebble_Sizes.Sort()
        If Top_10_Pebble_Sizes.Count > 10 Then
            ' Removing from the end backwards keeps the remaining indexes valid. With 12 entries,
            ' i runs 11 and then 10, and two entries are removed.
            For i As Integer = Top_10_Pebble_Sizes.Count - 1 To 10 Step -1
                Top_10_Pebble_Sizes.RemoveAt(i)
            Next

        End If
    End Sub
End Class
