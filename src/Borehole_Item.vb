Imports System.Data.SqlClient
Imports Utils.Data_Types.Utilities
Imports Utils.Borehole_DB
Imports System.Drawing

''' <summary>
''' Holds one borehole's collar record for the log sheet header. Each data property is marked
''' Display_Property True with Header_Item, so it prints in the header.
''' </summary>
Public Class Borehole_Item

    ''' <summary>
    ''' Each item gets a fresh GUID string when it is constructed, in the 36-character hyphenated
    ''' form that Guid.ToString gives. Gen_New_Guid is the only member here that replaces it.
    ''' </summary>
    Private _borehole_guid As String = Guid.NewGuid.ToString
    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, so a text property reads as an
    ''' empty string unless a setter assigns Nothing.
    ''' </summary>
    Private _borehole_id As String = String.Empty
    Private _borehole_original_id As String = String.Empty
    Private _deflection_id As String = String.Empty
    Private _borehole_type As String = String.Empty
    Private _surface_borehole As String = String.Empty
    ''' <summary>
    ''' 0D is a Decimal literal, which widens to the Double value 0 here.
    ''' </summary>
    Private _xcollar As Double = 0D
    Private _ycollar As Double = 0D
    Private _zcollar As Double = 0D
    ''' <summary>
    ''' The unit is kept apart from the coordinates and is not added to Collar_Combined, so the
    ''' printed collar values carry no unit.
    ''' </summary>
    Private _collar_uom As String = String.Empty
    ''' <summary>
    ''' Datum values default to 0 like the coordinates and are not part of Collar_Combined.
    ''' </summary>
    Private _datum_XY As Double = 0D
    Private _datum_Z As Double = 0D
    ''' <summary>
    ''' These defaults repeat the constructor's fallbacks, so an item looks the same whether a
    ''' column was absent or null.
    ''' </summary>
    Private _collar_start_date As Date = DateTime.Now
    Private _collar_end_date As Date = DateTime.Now
    ''' <summary>
    ''' Phase through Survey_Method are plain text fields with the same empty default as the
    ''' identifiers above.
    ''' </summary>
    Private _phase As String = String.Empty
    Private _farm As String = String.Empty
    Private _working_place As String = String.Empty
    Private _survey_company As String = String.Empty
    Private _drilling_company As String = String.Empty
    Private _logged_by As String = String.Empty
    Private _survey_method As String = String.Empty
    ''' <summary>
    ''' Casing size and casing length each have their own unit field, and this class does no
    ''' conversion between units.
    ''' </summary>
    Private _casing_size As Double = 0D
    Private _casing_size_uom As String = String.Empty
    Private _casing_length As Double = 0D
    Private _casing_length_uom As String = String.Empty
    ''' <summary>
    ''' The three flags default to False, which is also what the constructor gives for a missing or
    ''' null column, so False on the sheet can also mean unknown.
    ''' </summary>
    Private _capped As Boolean = False
    Private _marked As Boolean = False
    Private _grouted As Boolean = False
    Private _core_location As String = String.Empty
    Private _collar_remarks As String = String.Empty
    Private _collar_combined As String = String.Empty

    'Unique to this item, allows sorting by page on each created page

    'Printing Related Items
    Private _page As Integer = 0
    Private _section As Integer = 0
    ''' <summary>
    ''' Rectangle is a Structure, so Nothing here gives the all-zero value, the same as
    ''' Rectangle.Empty in Core_Item.
    ''' </summary>
    Private _rectangle As Rectangle = Nothing
    ''' <summary>
    ''' White space and margin start at 0 and change only through their setters.
    ''' </summary>
    Private _white_space As Integer = 0
    Private _margin As Integer = 0


    ''' <summary>
    ''' Setters here store the value as given, with no trimming or null check, so assigning Nothing
    ''' makes the getter return Nothing despite the String.Empty default.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Borehole_Id() As String
        Get
            Return _borehole_id
        End Get
        Set(ByVal value As String)
            _borehole_id = value
        End Set
    End Property

    ''' <summary>
    ''' Borehole_Original_Id is filled from its own column and is independent of Borehole_Id.
    ''' Nothing in this class links the two.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Borehole_Original_Id() As String
        Get
            Return _borehole_original_id
        End Get
        Set(ByVal value As String)
            _borehole_original_id = value
        End Set
    End Property


    ''' <summary>
    ''' Deflection_Id is kept as text, and nothing in this class relates it to Borehole_Id or
    ''' Borehole_Original_Id.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
     <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Deflection_Id() As String
        Get
            Return _deflection_id
        End Get
        Set(ByVal value As String)
            _deflection_id = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
     <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Borehole_Type() As String
        Get
            Return _borehole_type
        End Get
        Set(ByVal value As String)
            _borehole_type = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Surface_Borehole() As String
        Get
            Return _surface_borehole
        End Get
        Set(ByVal value As String)
            _surface_borehole = value
        End Set
    End Property

    ''' <summary>
    ''' Collar_Combined reads this field on every call, so a new Xcollar value shows in the next
    ''' read of Collar_Combined. The same holds for Ycollar and Zcollar.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
     <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Xcollar() As Double
        Get
            Return _xcollar
        End Get
        Set(ByVal value As Double)
            _xcollar = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Ycollar() As Double
        Get
            Return _ycollar
        End Get
        Set(ByVal value As Double)
            _ycollar = value
        End Set
    End Property

    ''' <summary>
    ''' Zcollar supplies the Z line of Collar_Combined, which, unlike the X and Y lines, has no line
    ''' break after it.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Zcollar() As Double
        Get
            Return _zcollar
        End Get
        Set(ByVal value As Double)
            _zcollar = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
   <Section_Type(Item_Type.Data, Graph_Type.None)> _
   Public Property Collar_Uom() As String
        Get
            Return _collar_uom
        End Get
        Set(ByVal value As String)
            _collar_uom = value
        End Set
    End Property

    ''' <summary>
    ''' Datum_XY and Datum_Z are stored as read, and no code in this class applies them to the
    ''' collar coordinates.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Datum_XY() As Double
        Get
            Return _datum_XY
        End Get
        Set(ByVal value As Double)
            _datum_XY = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Datum_Z() As Double
        Get
            Return _datum_Z
        End Get
        Set(ByVal value As Double)
            _datum_Z = value
        End Set
    End Property

    ''' <summary>
    ''' No check ties the start and end dates together, so an end date earlier than the start date
    ''' is kept as read.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_Start_Date() As Date
        Get
            Return _collar_start_date
        End Get
        Set(ByVal value As Date)
            _collar_start_date = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_End_Date() As Date
        Get
            Return _collar_end_date
        End Get
        Set(ByVal value As Date)
            _collar_end_date = value
        End Set
    End Property

    ''' <summary>
    ''' Phase through Logged_By carry the same pair of attributes as the identifiers above and
    ''' simply store the text the constructor read.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Phase() As String
        Get
            Return _phase
        End Get
        Set(ByVal value As String)
            _phase = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Farm() As String
        Get
            Return _farm
        End Get
        Set(ByVal value As String)
            _farm = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Working_Place() As String
        Get
            Return _working_place
        End Get
        Set(ByVal value As String)
            _working_place = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Survey_Company() As String
        Get
            Return _survey_company
        End Get
        Set(ByVal value As String)
            _survey_company = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Drilling_Company() As String
        Get
            Return _drilling_company
        End Get
        Set(ByVal value As String)
            _drilling_company = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Logged_By() As String
        Get
            Return _logged_by
        End Get
        Set(ByVal value As String)
            _logged_by = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
   <Section_Type(Item_Type.Data, Graph_Type.None)> _
   Public Property Survey_Method() As String
        Get
            Return _survey_method
        End Get
        Set(ByVal value As String)
            _survey_method = value
        End Set
    End Property

    ''' <summary>
    ''' Casing_Size is a bare number, and its unit is held separately in Casing_Size_Uom.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
 <Section_Type(Item_Type.Data, Graph_Type.None)> _
 Public Property Casing_Size() As Double
        Get
            Return _casing_size
        End Get
        Set(ByVal value As Double)
            _casing_size = value
        End Set
    End Property

    ''' <summary>
    ''' Casing_Size_Uom is text stored beside Casing_Size. Setting one does not change the other.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Casing_Size_Uom() As String
        Get
            Return _casing_size_uom
        End Get
        Set(ByVal value As String)
            _casing_size_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Casing_Length() As Double
        Get
            Return _casing_length
        End Get
        Set(ByVal value As Double)
            _casing_length = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
   <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Casing_Length_Uom() As String
        Get
            Return _casing_length_uom
        End Get
        Set(ByVal value As String)
            _casing_length_uom = value
        End Set
    End Property

    ''' <summary>
    ''' Capped, Marked and Grouted are Booleans, so a sheet that prints them cannot show a third
    ''' state for a missing or null column.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Capped() As Boolean
        Get
            Return _capped
        End Get
        Set(ByVal value As Boolean)
            _capped = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Marked() As Boolean
        Get
            Return _marked
        End Get
        Set(ByVal value As Boolean)
            _marked = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Grouted() As Boolean
        Get
            Return _grouted
        End Get
        Set(ByVal value As Boolean)
            _grouted = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Core_Location() As String
        Get
            Return _core_location
        End Get
        Set(ByVal value As String)
            _core_location = value
        End Set
    End Property

    ''' <summary>
    ''' Collar_Remarks is stored at whatever length the column returns, and this class does not
    ''' shorten or wrap it.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_Remarks() As String
        Get
            Return _collar_remarks
        End Get
        Set(ByVal value As String)
            _collar_remarks = value
        End Set
    End Property

    ''' <summary>
    ''' The False in Display_Property keeps this layout value out of the printed fields. It defaults
    ''' to 0 until something assigns a page.
    ''' </summary>
    <Display_Property(False, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.None, Graph_Type.None)> _
    Public Property Page() As Integer
        Get
            Return _page
        End Get
        Set(ByVal value As Integer)
            _page = value
        End Set
    End Property

    ''' <summary>
    ''' Core_Item names this property Rect, but this class names it Rectangle, the same name as its
    ''' System.Drawing type.
    ''' </summary>
    <Display_Property(False, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.None, Graph_Type.None)> _
    Public Property Rectangle() As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property

    ''' <summary>
    ''' White_Space and Margin are layout values with Display_Property False, like Page and
    ''' Rectangle, and they default to 0.
    ''' </summary>
    <Display_Property(False, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.None, Graph_Type.None)> _
    Public Property White_Space() As Integer
        Get
            Return _white_space
        End Get
        Set(ByVal value As Integer)
            _white_space = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.None, Graph_Type.None)> _
    Public Property Margin() As Integer
        Get
            Return _margin
        End Get
        Set(ByVal value As Integer)
            _margin = value
        End Set
    End Property

    ''' <summary>
    ''' Built from the coordinate fields each time it is read. For X 1234.5, Y -20 and Z 0 it gives
    ''' "Collar X: 1234.5", " Y: -20" and " Z: 0" on three lines. ToString uses the current culture,
    ''' so the decimal separator can change between machines.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Collar_Combined() As String
        Get
            ' The string is rebuilt on each read and never stored, so it always matches the
            ' current coordinate fields.
            Dim output As String = String.Empty
            ' Double.ToString uses a general format with no fixed decimal places, so a stored
            ' 1234.50 prints as 1234.5.
            output &= "Collar X: " & _xcollar.ToString & vbCrLf
            output &= " Y: " & _ycollar.ToString & vbCrLf
            ' The Z part has no vbCrLf, so the text ends without a trailing line break.
            output &= " Z: " & _zcollar.ToString
            Return output
        End Get

    End Property

    ''' <summary>
    ''' Always the same run of underscores. It is shown as a header field so a blank line is printed
    ''' for a hand signature.
    ''' </summary>
    <Display_Property(True, Display_Type.Header_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Signature() As String
        Get
            Return "________________________________"
        End Get
    End Property

    ''' <summary>
    ''' Reads the row the reader is on now, so the caller must already have called Read. A column
    ''' that is absent and a column holding DBNull get the same default, so the sheet cannot tell
    ''' them apart. Values are converted implicitly, so a column whose type cannot convert to the
    ''' field's type throws InvalidCastException here.
    ''' </summary>
    Sub New(ByVal data_reader As SqlDataReader)
        ' With lets every check below use the reader's members directly. Each column is looked up
        ' by name, so the column order the procedure returns does not matter.
        With data_reader
            ' FieldExists is tested first because reading Item with a name the result set lacks
            ' throws IndexOutOfRangeException on a SqlDataReader.
            If Not .FieldExists("Borehole_Id") Then
                _borehole_id = String.Empty
            ' The DBNull test comes before the assignment because converting DBNull.Value to
            ' String throws InvalidCastException.
            ElseIf .Item("Borehole_Id") Is DBNull.Value Then
                _borehole_id = String.Empty
            Else
                ' Assigned by implicit conversion, so a non-text column type is turned into its
                ' string form.
                _borehole_id = .Item("Borehole_Id")
            End If


            ' Every column below follows the same three-way pattern: absent, DBNull, or a
            ' converted value. The first two cases get a default that depends on the field's type.
            If Not .FieldExists("Borehole_Original_Id") Then
                _borehole_original_id = String.Empty
            ElseIf .Item("Borehole_Original_Id") Is DBNull.Value Then
                _borehole_original_id = String.Empty
            Else
                _borehole_original_id = .Item("Borehole_Original_Id")
            End If

            If Not .FieldExists("Deflection_Id") Then
                _deflection_id = String.Empty
            ElseIf .Item("Deflection_Id") Is DBNull.Value Then
                _deflection_id = String.Empty
            Else
                _deflection_id = .Item("Deflection_Id")
            End If


            ' Borehole_Type and Surface_Borehole are both read as text. Surface_Borehole is a
            ' String, not a Boolean, so a bit column would arrive as the text True or False.
            If Not .FieldExists("Borehole_Type") Then
                _borehole_type = String.Empty
            ElseIf .Item("Borehole_Type") Is DBNull.Value Then
                _borehole_type = String.Empty
            Else
                _borehole_type = .Item("Borehole_Type")
            End If

            If Not .FieldExists("Surface_Borehole") Then
                _surface_borehole = String.Empty
            ElseIf .Item("Surface_Borehole") Is DBNull.Value Then
                _surface_borehole = String.Empty
            Else
                _surface_borehole = .Item("Surface_Borehole")
            End If

            ' A missing coordinate becomes 0, so a collar at X 0 cannot be told apart from one
            ' with no X value.
            If Not .FieldExists("Xcollar") Then
                _xcollar = 0D
            ElseIf .Item("Xcollar") Is DBNull.Value Then
                _xcollar = 0D
            Else
                ' Assigned by implicit conversion, so a numeric column of another type becomes a
                ' Double. A column that cannot convert throws.
                _xcollar = .Item("Xcollar")
            End If

            ' Ycollar and Zcollar repeat the Xcollar handling, and each falls back to 0 on its
            ' own, so one coordinate can be real while another is a default.
            If Not .FieldExists("Ycollar") Then
                _ycollar = 0D
            ElseIf .Item("Ycollar") Is DBNull.Value Then
                _ycollar = 0D
            Else
                _ycollar = .Item("Ycollar")
            End If

            If Not .FieldExists("Zcollar") Then
                _zcollar = 0D
            ElseIf .Item("Zcollar") Is DBNull.Value Then
                _zcollar = 0D
            Else
                _zcollar = .Item("Zcollar")
            End If
            If Not .FieldExists("Collar_Uom") Then
                _collar_uom = String.Empty
            ElseIf .Item("Collar_Uom") Is DBNull.Value Then
                _collar_uom = String.Empty
            Else
                _collar_uom = .Item("Collar_Uom")
            End If

            ' Datum_XY uses the same 0 fallback as the coordinates.
            If Not .FieldExists("Datum_XY") Then
                _datum_XY = 0D
            ElseIf .Item("Datum_XY") Is DBNull.Value Then
                _datum_XY = 0D
            Else
                _datum_XY = .Item("Datum_XY")
            End If

            If Not .FieldExists("Datum_Z") Then
                _datum_Z = 0D
            ElseIf .Item("Datum_Z") Is DBNull.Value Then
                _datum_Z = 0D
            Else
                _datum_Z = .Item("Datum_Z")
            End If

            ' A missing or null date falls back to the time of loading, not a blank. Start and end
            ' take separate readings of Now, so they can differ slightly.
            If Not .FieldExists("Collar_Start_Date") Then
                _collar_start_date = DateTime.Now
            ElseIf .Item("Collar_Start_Date") Is DBNull.Value Then
                _collar_start_date = DateTime.Now
            Else
                ' The value converts implicitly to Date. A datetime column maps directly, and a
                ' text column is parsed, throwing InvalidCastException when it does not hold a
                ' date.
                _collar_start_date = .Item("Collar_Start_Date")
            End If

            If Not .FieldExists("Collar_End_Date") Then
                _collar_end_date = DateTime.Now
            ElseIf .Item("Collar_End_Date") Is DBNull.Value Then
                _collar_end_date = DateTime.Now
            Else
                _collar_end_date = .Item("Collar_End_Date")
            End If

            ' From here to Survey_Method, each text column gets String.Empty when absent or null.
            ' For a result set without Phase, FieldExists is False and Item is never read.
            If Not .FieldExists("Phase") Then
                _phase = String.Empty
            ElseIf .Item("Phase") Is DBNull.Value Then
                _phase = String.Empty
            Else
                _phase = .Item("Phase")
            End If

            If Not .FieldExists("Farm") Then
                _farm = String.Empty
            ElseIf .Item("Farm") Is DBNull.Value Then
                _farm = String.Empty
            Else
                _farm = .Item("Farm")
            End If


            If Not .FieldExists("Working_Place") Then
                _working_place = String.Empty
            ElseIf .Item("Working_Place") Is DBNull.Value Then
                _working_place = String.Empty
            Else
                _working_place = .Item("Working_Place")
            End If

            If Not .FieldExists("Survey_Company") Then
                _survey_company = String.Empty
            ElseIf .Item("Survey_Company") Is DBNull.Value Then
                _survey_company = String.Empty
            Else
                _survey_company = .Item("Survey_Company")
            End If

            If Not .FieldExists("Drilling_Company") Then
                _drilling_company = String.Empty
            ElseIf .Item("Drilling_Company") Is DBNull.Value Then
                _drilling_company = String.Empty
            Else
                _drilling_company = .Item("Drilling_Company")
            End If

            ' Logged_By is stored as read, with no lookup or formatting applied.
            If Not .FieldExists("Logged_By") Then
                _logged_by = String.Empty
            ElseIf .Item("Logged_By") Is DBNull.Value Then
                _logged_by = String.Empty
            Else
                _logged_by = .Item("Logged_By")
            End If

            If Not .FieldExists("Survey_Method") Then
                _survey_method = String.Empty
            ElseIf .Item("Survey_Method") Is DBNull.Value Then
                _survey_method = String.Empty
            Else
                _survey_method = .Item("Survey_Method")
            End If

            ' Casing_Size and Casing_Length fall back to 0 and their unit fields to String.Empty,
            ' so a missing casing prints as 0 with no unit.
            If Not .FieldExists("Casing_Size") Then
                _casing_size = 0D
            ElseIf .Item("Casing_Size") Is DBNull.Value Then
                _casing_size = 0D
            Else
                _casing_size = .Item("Casing_Size")
            End If

            If Not .FieldExists("Casing_Size_Uom") Then
                _casing_size_uom = String.Empty
            ElseIf .Item("Casing_Size_Uom") Is DBNull.Value Then
                _casing_size_uom = String.Empty
            Else
                _casing_size_uom = .Item("Casing_Size_Uom")
            End If

            If Not .FieldExists("Casing_Length") Then
                _casing_length = 0D
            ElseIf .Item("Casing_Length") Is DBNull.Value Then
                _casing_length = 0D
            Else
                _casing_length = .Item("Casing_Length")
            End If

            If Not .FieldExists("Casing_Length_Uom") Then
                _casing_length_uom = String.Empty
            ElseIf .Item("Casing_Length_Uom") Is DBNull.Value Then
                _casing_length_uom = String.Empty
            Else
                _casing_length_uom = .Item("Casing_Length_Uom")
            End If

            If Not .FieldExists("Capped") Then
                _capped = False
            ElseIf .Item("Capped") Is DBNull.Value Then
                _capped = False
            Else
                ' Assigned by implicit conversion to Boolean. A bit column maps directly, while a
                ' value that cannot convert throws InvalidCastException.
                _capped = .Item("Capped")
            End If

            If Not .FieldExists("Marked") Then
                _marked = False
            ElseIf .Item("Marked") Is DBNull.Value Then
                _marked = False
            Else
                _marked = .Item("Marked")
            End If
            ' Grouted uses the same False fallback as Capped and Marked.
            If Not .FieldExists("Grouted") Then
                _grouted = False
            ElseIf .Item("Grouted") Is DBNull.Value Then
                _grouted = False
            Else
                _grouted = .Item("Grouted")
            End If

            ' Core_Location is free text, read with the same empty-string fallback.
            If Not .FieldExists("Core_Location") Then
                _core_location = String.Empty
            ElseIf .Item("Core_Location") Is DBNull.Value Then
                _core_location = String.Empty
            Else
                _core_location = .Item("Core_Location")
            End If

            ' Collar_Remarks is the last column read. The reader is left on the same row, because
            ' the constructor never calls Read.
            If Not .FieldExists("Collar_Remarks") Then
                _collar_remarks = String.Empty
            ElseIf .Item("Collar_Remarks") Is DBNull.Value Then
                _collar_remarks = String.Empty
            Else
                _collar_remarks = .Item("Collar_Remarks")
            End If

        End With
    End Sub

    ''' <summary>
    ''' Replaces the GUID given at construction with a fresh one.
    ''' </summary>
    Public Sub Gen_New_Guid()
        ' Only this field changes, and every collar and layout value stays as it was.
        _borehole_guid = Guid.NewGuid.ToString
    End Sub

End Class
