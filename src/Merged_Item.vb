Imports System.Drawing

''' <summary>
''' One depth interval of a drill hole, merged from the assay, core, geology, recovery and
''' stratigraphy items plus hole-level data. The Display_Property and Section_Type attributes on
''' each property decide whether and how that value appears on a report page. Fields without a
''' public property (_section, _white_space, _margin) are never read or written by this class.
''' </summary>
Public Class Merged_Item

#Region "Fields"

    ''' <summary>
    ''' String fields start as String.Empty, so a property read before any set returns an empty
    ''' string. Either constructor can still store Nothing if it is given Nothing.
    ''' </summary>
    Private _borehole_id As String = String.Empty
    Private _surface_borehole As Boolean = False
    ''' <summary>
    ''' The collar coordinates stay Single from end to end. Both the constructor and Generate take
    ''' them as Single, so no widening, parsing or rounding happens between the caller and this
    ''' field.
    ''' </summary>
    Private _collar_x As Single = 0
    Private _collar_y As Single = 0
    Private _collar_z As Single = 0
    ''' <summary>
    ''' The interval ends are Double while the collar coordinates are Single. A collar value is
    ''' never converted by this class.
    ''' </summary>
    Private _from As Double = 0
    ''' <summary>
    ''' _from and _to together bound the interval, but nothing here checks their order or sign. An
    ''' interval given as 5 to 3, or one with a negative depth, is stored exactly as supplied.
    ''' </summary>
    Private _to As Double = 0
    ''' <summary>
    ''' The constructor takes the grades in the order copper, gold, silver, uranium, while these
    ''' fields list silver first. Field order has no effect on assignment, but anyone matching
    ''' arguments by eye must follow the parameter list, not this block.
    ''' </summary>
    Private _assay_silver As Double = 0
    Private _assay_gold As Double = 0
    Private _assay_copper As Double = 0
    Private _assay_uranium As Double = 0
    ''' <summary>
    ''' The formatted assay strings are built on every read and never cached. Setting this unit at
    ''' any time changes all four text forms on their next read.
    ''' </summary>
    Private _assay_uom As String = String.Empty
    Private _assay_reef As String = String.Empty
    Private _assay_reef_name As String = String.Empty
    Private _assay_reef_color As String = String.Empty
    ''' <summary>
    ''' Core, geology, recovery, stratigraphy and survey each keep their own unit string. Only the
    ''' assay unit is joined into a computed property; the others are exposed only as separate
    ''' values.
    ''' </summary>
    Private _core_uom As String = String.Empty
    Private _core_size As String = String.Empty
    Private _core_survey_company As String = String.Empty
    Private _core_remarks As String = String.Empty
    Private _rod_type As String = String.Empty
    ''' <summary>
    ''' _unit_no is the only Integer among the geology detail fields. It arrives as an Integer
    ''' argument, so it skips the string parsing that the interval ends go through.
    ''' </summary>
    Private _unit_no As Integer = 0
    Private _grade As String = String.Empty
    Private _bottom_contact As String = String.Empty
    ''' <summary>
    ''' The size and roundness values are Single and are assigned straight from Single parameters.
    ''' They are never parsed from text, so culture settings do not affect them.
    ''' </summary>
    Private _ssf_max_size As Single = 0
    Private _colour As String = String.Empty
    Private _maturity As String = String.Empty
    Private _pebble_max_size As Single = 0
    Private _roundness As Single = 0
    Private _sorting As String = String.Empty
    Private _packing As String = String.Empty
    Private _assemblage As String = String.Empty
    Private _composition As String = String.Empty
    Private _mineral_type As String = String.Empty
    Private _mineral_max_size As Single = 0
    Private _occurence As String = String.Empty
    Private _position As String = String.Empty
    Private _amount As String = String.Empty
    Private _unit_grade As String = String.Empty
    Private _zone As String = String.Empty
    Private _farm As String = String.Empty
    Private _drilled_by As String = String.Empty
    Private _logged_by As String = String.Empty
    Private _geology_uom As String = String.Empty
    ''' <summary>
    ''' The bearing angle is a Double, but the public constructor receives it as a String and parses
    ''' it like the interval ends. The bearing text beside it stays a String and is never parsed.
    ''' </summary>
    Private _geology_core_bearing_angle As Double = 0
    Private _geology_core_bearing As String = String.Empty
    Private _geology_reef As String = String.Empty
    Private _geology_reef_name As String = String.Empty
    Private _geology_reef_color As String = String.Empty
    ''' <summary>
    ''' Specific gravity has no range check. A stored 0 can come from a true 0 or from a Nothing
    ''' argument, which the conversion turns into 0, and the two cannot be told apart afterwards.
    ''' </summary>
    Private _geology_specific_gravity As Double = 0
    Private _geology_remarks As String = String.Empty
    Private _lithology As String = String.Empty
    Private _geologist As String = String.Empty
    Private _recovery_uom As String = String.Empty
    ''' <summary>
    ''' The recovered core length is stored independently of the interval. For example, an interval
    ''' of 10 to 12 with a core length of 2.5 is kept as given, with no comparison against Merged_To
    ''' minus Merged_From.
    ''' </summary>
    Private _recovery_core_length As Double = 0
    Private _recovery_remarks As String = String.Empty
    Private _strat_uom As String = String.Empty
    Private _stratigraphy As String = String.Empty
    Private _stratigraphy_no As String = String.Empty
    ''' <summary>
    ''' _depth and the _survey_* fields are set only through their properties. Neither constructor
    ''' assigns them, so a new or cloned item has an empty depth, zero bearing, dip and declination,
    ''' and _survey_up False.
    ''' </summary>
    Private _depth As String = String.Empty
    ''' <summary>
    ''' The survey unit, like the other survey values, is reachable only through its property.
    ''' Callers that need it must set it after construction.
    ''' </summary>
    Private _survey_uom As String = String.Empty
    Private _survey_bearing As Double = 0
    Private _dip As Double = 0
    Private _magnetic_declination As Double = 0
    Private _survey_up As Boolean = False
    Private _survey_company As String = String.Empty
    ''' <summary>
    ''' Page, Rect, Cloned and Blank hold layout state. They are only ever set through their
    ''' properties and start at 0, an empty rectangle and False.
    ''' </summary>
    Private _page As Integer = 0
    Private _section As Integer = 0
    ''' <summary>
    ''' New Rectangle() is the all-zero rectangle (X, Y, Width and Height all 0).
    ''' </summary>
    Private _rectangle As Rectangle = New Rectangle()
    Private _white_space As Integer = 0
    Private _margin As Integer = 0
    ''' <summary>
    ''' Cloned and Blank are plain flags that the class stores but never branches on. Any meaning
    ''' they have comes from the code that sets and reads them.
    ''' </summary>
    Private _cloned As Boolean = False
    Private _blank As Boolean = False

#End Region ' Fields

#Region "Properties"

    ''' <summary>
    ''' Borehole_ID through Collar_Z carry Display_Property False with Display_Type.None. Maturity
    ''' through Logged_By and the four layout properties carry the same marking.
    ''' </summary>
    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Borehole_ID As String
        Get
            Return _borehole_id
        End Get
        Set(value As String)
            _borehole_id = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Surface_Borehole As Boolean
        Get
            Return _surface_borehole
        End Get
        Set(value As Boolean)
            _surface_borehole = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_X As Single
        Get
            Return _collar_x
        End Get
        Set(value As Single)
            _collar_x = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_Y As Single
        Get
            Return _collar_y
        End Get
        Set(value As Single)
            _collar_y = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Collar_Z As Single
        Get
            Return _collar_z
        End Get
        Set(value As Single)
            _collar_z = value
        End Set
    End Property

    ''' <summary>
    ''' Merged_From and Merged_To are the only properties marked Item_Type.Profile. Every other
    ''' property is marked either Data or Graph.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Profile, Graph_Type.None)> _
    Public Property Merged_From As Double
        Get
            ' The constructor parses this value from text, so formatting in the source is lost.
            ' For example, "12.30" comes back as 12.3.
            Return _from
        End Get
        Set(value As Double)
            ' Setting the property directly skips the string parsing in the constructor. Any
            ' Double is accepted, including a negative value or one below Merged_From.
            _from = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Profile, Graph_Type.None)> _
    Public Property Merged_To As Double
        Get
            Return _to
        End Get
        Set(value As Double)
            _to = value
        End Set
    End Property

    ''' <summary>
    ''' The four raw assay numbers carry Item_Type.Graph / LineHistogram with Display_Property
    ''' False. The formatted Merged_Silver .. Merged_Uranium strings below carry the Data /
    ''' Page_Item marking. Both forms read the same field, so changing one changes the other.
    ''' </summary>
    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram)> _
    Public Property Merged_Assay_Silver As Double
        Get
            ' A grade of 0 here may be a measured zero or the result of a Nothing argument to the
            ' constructor. The class keeps no flag that separates the two cases.
            Return _assay_silver
        End Get
        Set(value As Double)
            ' Merged_Silver has no setter, so this property is the only way to change the silver
            ' text shown in the formatted form.
            _assay_silver = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram)> _
    Public Property Merged_Assay_Gold As Double
        Get
            Return _assay_gold
        End Get
        Set(value As Double)
            _assay_gold = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram)> _
    Public Property Merged_Assay_Copper As Double
        Get
            Return _assay_copper
        End Get
        Set(value As Double)
            _assay_copper = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Graph, Graph_Type.LineHistogram)> _
    Public Property Merged_Assay_Uranium As Double
        Get
            Return _assay_uranium
        End Get
        Set(value As Double)
            _assay_uranium = value
        End Set
    End Property


    ''' <summary>
    ''' The number is formatted with the current culture and joined to the shared assay unit. For
    ''' example, 12.5 with unit "g/t" gives "12.5 g/t", while on a comma-decimal culture it gives
    ''' "12,5 g/t". An empty unit leaves a trailing space: "12.5 ".
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Merged_Silver As String
        Get
            ' Double.ToString() uses the general format, so very small or very large grades switch
            ' to exponent notation. For example, 0.00001 with unit "ppm" reads "1E-05 ppm".
            Return _assay_silver.ToString() + " " + _assay_uom
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Merged_Gold As String
        Get
            ' All operands here are typed String, so + concatenates and treats a Nothing unit as
            ' empty. A Nothing _assay_uom gives "3 " for a gold value of 3 rather than throwing.
            Return _assay_gold.ToString() + " " + _assay_uom
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Merged_Copper As String
        Get
            ' A zero grade prints as "0" followed by the unit, for example "0 g/t". A missing
            ' assay and a true zero therefore read the same.
            Return _assay_copper.ToString() + " " + _assay_uom
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public ReadOnly Property Merged_Uranium As String
        Get
            ' Whole-number grades print without decimals while fractional ones keep them. For
            ' example, 250 gives "250 ppm" and 250.5 gives "250.5 ppm".
            Return _assay_uranium.ToString() + " " + _assay_uom
        End Get
    End Property

    ''' <summary>
    ''' This single unit applies to all four assay values and their text forms. There is no
    ''' per-element unit.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_UOM As String
        Get
            ' Changing this value relabels all four formatted grades without converting any
            ' number. Switching "g/t" to "ppm" changes only the suffix, not the digits.
            Return _assay_uom
        End Get
        Set(value As String)
            _assay_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Assay_Reef As String
        Get
            ' The assay reef values are separate from the geology reef values. Generate fills each
            ' set from a different log item, and this class never compares or reconciles them.
            Return _assay_reef
        End Get
        Set(value As String)
            _assay_reef = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Assay_Reef_Name As String
        Get
            Return _assay_reef_name
        End Get
        Set(value As String)
            _assay_reef_name = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Assay_Reef_Color As String
        Get
            ' The reef colour is kept as text. This class never turns it into a
            ' System.Drawing.Color; the only System.Drawing type it uses is Rectangle.
            Return _assay_reef_color
        End Get
        Set(value As String)
            _assay_reef_color = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Core_Uom As String
        Get
            Return _core_uom
        End Get
        Set(value As String)
            _core_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Core_Size As String
        Get
            Return _core_size
        End Get
        Set(value As String)
            _core_size = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Core_Survey_Company As String
        Get
            Return _core_survey_company
        End Get
        Set(value As String)
            _core_survey_company = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Core_Remarks As String
        Get
            Return _core_remarks
        End Get
        Set(value As String)
            _core_remarks = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Rod_Type As String
        Get
            Return _rod_type
        End Get
        Set(value As String)
            _rod_type = value
        End Set
    End Property

    ''' <summary>
    ''' Unit_No through Colour carry Display_Property False with Display_Type.Page_Item. Maturity
    ''' and the properties after it carry Display_Type.None instead.
    ''' </summary>
    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Unit_No As Integer
        Get
            ' Unit_No defaults to 0 and is not checked. Zero or negative numbers are stored as
            ' given.
            Return _unit_no
        End Get
        Set(value As Integer)
            _unit_no = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Grade As String
        Get
            Return _grade
        End Get
        Set(value As String)
            _grade = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Bottom_Contact As String
        Get
            Return _bottom_contact
        End Get
        Set(value As String)
            _bottom_contact = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property SSF_Max_Size As Single
        Get
            Return _ssf_max_size
        End Get
        Set(value As Single)
            _ssf_max_size = value
        End Set
    End Property

    <Display_Property(False, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Colour As String
        Get
            Return _colour
        End Get
        Set(value As String)
            _colour = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Maturity As String
        Get
            Return _maturity
        End Get
        Set(value As String)
            _maturity = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Pebble_Max_Size As Single
        Get
            Return _pebble_max_size
        End Get
        Set(value As Single)
            _pebble_max_size = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Roundness As Single
        Get
            Return _roundness
        End Get
        Set(value As Single)
            _roundness = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Sorting As String
        Get
            Return _sorting
        End Get
        Set(value As String)
            _sorting = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Packing As String
        Get
            Return _packing
        End Get
        Set(value As String)
            _packing = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Assemblage As String
        Get
            Return _assemblage
        End Get
        Set(value As String)
            _assemblage = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Composition As String
        Get
            Return _composition
        End Get
        Set(value As String)
            _composition = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Mineral_Type As String
        Get
            Return _mineral_type
        End Get
        Set(value As String)
            _mineral_type = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Mineral_Max_Size As Single
        Get
            Return _mineral_max_size
        End Get
        Set(value As Single)
            _mineral_max_size = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Occurence As String
        Get
            Return _occurence
        End Get
        Set(value As String)
            _occurence = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Position As String
        Get
            Return _position
        End Get
        Set(value As String)
            _position = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Amount As String
        Get
            Return _amount
        End Get
        Set(value As String)
            _amount = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Unit_Grade As String
        Get
            Return _unit_grade
        End Get
        Set(value As String)
            _unit_grade = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Zone As String
        Get
            Return _zone
        End Get
        Set(value As String)
            _zone = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Farm As String
        Get
            Return _farm
        End Get
        Set(value As String)
            _farm = value
        End Set
    End Property

    ''' <summary>
    ''' Farm, Drilled_By and Logged_By are filled from Generate's own arguments, not from any of the
    ''' log items passed to it.
    ''' </summary>
    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Drilled_By As String
        Get
            Return _drilled_by
        End Get
        Set(value As String)
            _drilled_by = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Logged_By As String
        Get
            Return _logged_by
        End Get
        Set(value As String)
            _logged_by = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Uom As String
        Get
            Return _geology_uom
        End Get
        Set(value As String)
            _geology_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Core_Bearing_Angle As Double
        Get
            ' The parsed angle is not normalised. A value of 370 stays 370 rather than becoming
            ' 10, and negative angles keep their sign.
            Return _geology_core_bearing_angle
        End Get
        Set(value As Double)
            _geology_core_bearing_angle = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Core_Bearing As String
        Get
            Return _geology_core_bearing
        End Get
        Set(value As String)
            _geology_core_bearing = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Reef As String
        Get
            Return _geology_reef
        End Get
        Set(value As String)
            _geology_reef = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Reef_Name As String
        Get
            Return _geology_reef_name
        End Get
        Set(value As String)
            _geology_reef_name = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Reef_Color As String
        Get
            Return _geology_reef_color
        End Get
        Set(value As String)
            _geology_reef_color = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Specific_Gravity As Double
        Get
            Return _geology_specific_gravity
        End Get
        Set(value As Double)
            _geology_specific_gravity = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geology_Remarks As String
        Get
            Return _geology_remarks
        End Get
        Set(value As String)
            _geology_remarks = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Lithology As String
        Get
            Return _lithology
        End Get
        Set(value As String)
            _lithology = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Geologist As String
        Get
            Return _geologist
        End Get
        Set(value As String)
            _geologist = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Recovery_Uom As String
        Get
            Return _recovery_uom
        End Get
        Set(value As String)
            _recovery_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Recovery_Core_Length As Double
        Get
            ' This getter returns the Double parsed in the constructor, or the last value set.
            ' Nothing ties it to the interval length.
            Return _recovery_core_length
        End Get
        Set(value As Double)
            _recovery_core_length = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Recovery_Remarks As String
        Get
            Return _recovery_remarks
        End Get
        Set(value As String)
            _recovery_remarks = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Strat_Uom As String
        Get
            Return _strat_uom
        End Get
        Set(value As String)
            _strat_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Stratigraphy As String
        Get
            Return _stratigraphy
        End Get
        Set(value As String)
            _stratigraphy = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Stratigraphy_No As String
        Get
            Return _stratigraphy_no
        End Get
        Set(value As String)
            _stratigraphy_no = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Depth As String
        Get
            ' Merged_Depth is text, unlike the Double interval ends. No parse or culture rule
            ' applies to it, and it can hold any string, including one that is not a number.
            Return _depth
        End Get
        Set(value As String)
            _depth = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Survey_Uom As String
        Get
            Return _survey_uom
        End Get
        Set(value As String)
            _survey_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Survey_Bearing As Double
        Get
            ' The survey bearing and the values after it are stored without any range check or
            ' normalisation. A bearing of 400 or a dip of 120 is kept unchanged.
            Return _survey_bearing
        End Get
        Set(value As Double)
            _survey_bearing = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Dip As Double
        Get
            Return _dip
        End Get
        Set(value As Double)
            _dip = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Magnetic_Declination As Double
        Get
            Return _magnetic_declination
        End Get
        Set(value As Double)
            _magnetic_declination = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Survey_Up As Boolean
        Get
            ' The up flag is only stored. No other survey value or the interval ends are adjusted
            ' by it.
            Return _survey_up
        End Get
        Set(value As Boolean)
            _survey_up = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Merged_Survey_Company As String
        Get
            Return _survey_company
        End Get
        Set(value As String)
            _survey_company = value
        End Set
    End Property


    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Page As Integer
        Get
            ' Page defaults to 0, and any Integer is accepted, including negative numbers. Clone
            ' leaves it at 0 in the copy.
            Return _page
        End Get
        Set(value As Integer)
            _page = value
        End Set
    End Property

    ''' <summary>
    ''' Rectangle is a structure, so the getter returns a copy. A caller must assign a whole new
    ''' Rectangle here; changing X or Width on the returned value does not update the stored
    ''' rectangle.
    ''' </summary>
    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Rect As Rectangle
        Get
            Return _rectangle
        End Get
        Set(value As Rectangle)
            ' Setting Rect replaces X, Y, Width and Height together, which is the only way to
            ' change any of them.
            _rectangle = value
        End Set
    End Property

    ''' <summary>
    ''' Clone does not set this flag. The copy starts with Cloned = False until the caller sets it.
    ''' </summary>
    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Cloned As Boolean
        Get
            Return _cloned
        End Get
        Set(value As Boolean)
            _cloned = value
        End Set
    End Property

    <Display_Property(False, Display_Type.None)> _
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    Public Property Blank As Boolean
        Get
            ' Blank defaults to False. A copy made by Clone also starts with Blank set to False.
            Return _blank
        End Get
        Set(value As Boolean)
            _blank = value
        End Set
    End Property

#End Region ' Properties

#Region "Constructor"

    ''' <summary>
    ''' Takes every value as positional arguments. Several numeric values arrive as String: from,
    ''' to, recovery core length, core bearing angle, specific gravity and the four assays. They are
    ''' assigned to Double fields through Visual Basic's implicit conversion, which parses with the
    ''' current culture. A non-numeric or empty string throws InvalidCastException here, and a
    ''' Nothing string becomes 0.
    ''' </summary>
    Public Sub New(borehole_id As String, surface_borehole As Boolean, collar_x As Single, collar_y As Single, collar_z As Single, _
                   item_from As String, item_to As String, item_strat_uom As String, item_stratigraphy As String, item_stratigraphy_no As String, item_recovery_remarks As String, item_recovery_core_length As String, _
                    item_recovery_uom As String, item_geology_core_bearing As String, item_geology_core_bearing_angle As String, item_geologist As String, _
                   item_lithology As String, item_geology_reef As String, item_geology_reef_color As String, item_geology_reef_name As String, item_geology_remarks As String, item_geology_specific_gravity As String, _
                    unit_no As Integer, grade As String, bottom_contact As String, ssf_max_size As Single, colour As String, maturity As String, pebble_max_size As Single, _
                    roundness As Single, sorting As String, packing As String, assemblage As String, composition As String, mineral_type As String, mineral_max_size As Single, _
                    occurence As String, position As String, amount As String, unit_grade As String, zone As String, farm As String, drilled_by As String, logged_by As String, _
                   item_geology_uom As String, item_core_remarks As String, item_core_size As String, item_core_survey_company As String, _
                    item_core_uom As String, item_rod_type As String, item_assay_reef As String, item_assay_reef_color As String, item_assay_reef_name As String, _
                    item_assay_copper As String, item_assay_gold As String, item_assay_silver As String, item_assay_uranium As String, item_assay_uom As String)
        '' Core
        _borehole_id = borehole_id
        ' The hole-level values come first in the parameter list and are copied exactly as given;
        ' none goes through a string conversion.
        _surface_borehole = surface_borehole
        _collar_x = collar_x
        _collar_y = collar_y
        _collar_z = collar_z
        ' Conversion example: "12.3" becomes 12.3. On a culture whose decimal separator is a
        ' comma, "12.3" is not read as 12.3 unless that culture's grouping rules happen to accept
        ' it.
        _from = item_from
        ' Assigning a String to a Double here compiles only because Option Strict is off. If _from
        ' parses but _to throws, the exception leaves the constructor and no half-filled object is
        ' ever returned to the caller.
        _to = item_to
        ' strat
        _strat_uom = item_strat_uom
        _stratigraphy = item_stratigraphy
        ' The stratigraphy number is kept as text, so a value such as "07" keeps its leading zero.
        _stratigraphy_no = item_stratigraphy_no
        ' recovery
        _recovery_remarks = item_recovery_remarks
        ' Same string-to-Double conversion as the interval ends: an empty recovery length throws
        ' rather than giving 0.
        _recovery_core_length = item_recovery_core_length
        _recovery_uom = item_recovery_uom
        ' geology
        _geology_core_bearing = item_geology_core_bearing
        ' The bearing text is stored before the angle is parsed. If the angle throws, construction
        ' stops and the partly filled object is discarded.
        _geology_core_bearing_angle = item_geology_core_bearing_angle
        _geologist = item_geologist
        _lithology = item_lithology
        _geology_reef = item_geology_reef
        _geology_reef_color = item_geology_reef_color
        _geology_reef_name = item_geology_reef_name
        _geology_remarks = item_geology_remarks
        ' Specific gravity is the last String-to-Double conversion among the geology values. Any
        ' one of these conversions can end construction with an InvalidCastException.
        _geology_specific_gravity = item_geology_specific_gravity
        _geology_uom = item_geology_uom
        ' From Unit_No on, the geology detail values arrive already typed. The Integer and Single
        ' arguments are stored without parsing.
        _unit_no = unit_no
        _grade = grade
        _bottom_contact = bottom_contact
        _ssf_max_size = ssf_max_size
        _colour = colour
        _maturity = maturity
        _pebble_max_size = pebble_max_size
        _roundness = roundness
        _sorting = sorting
        _packing = packing
        _assemblage = assemblage
        _composition = composition
        _mineral_type = mineral_type
        _mineral_max_size = mineral_max_size
        _occurence = occurence
        _position = position
        _amount = amount
        _unit_grade = unit_grade
        _zone = zone
        '' Borehole
        _farm = farm
        _drilled_by = drilled_by
        _logged_by = logged_by
        '' Core
        _core_remarks = item_core_remarks
        _core_size = item_core_size
        _core_survey_company = item_core_survey_company
        _core_uom = item_core_uom
        _rod_type = item_rod_type
        '' Assay
        _assay_reef = item_assay_reef
        _assay_reef_color = item_assay_reef_color
        _assay_reef_name = item_assay_reef_name
        ' The assay grades are also converted from strings. A blank grade throws here instead of
        ' becoming 0.
        _assay_copper = item_assay_copper
        _assay_gold = item_assay_gold
        _assay_silver = item_assay_silver
        _assay_uranium = item_assay_uranium
        ' The unit is assigned last and never parsed, so an empty or Nothing unit cannot make
        ' construction fail.
        _assay_uom = item_assay_uom
    End Sub

    ''' <summary>
    ''' Copy constructor used only by Clone. It copies the interval ends and the strat, recovery,
    ''' geology (UOM, bearing, reef, remarks, lithology, geologist, specific gravity), core and
    ''' assay values. It does not copy the hole data (id, surface flag, collar), the geology detail
    ''' fields from Unit_No through Zone, farm, drilled_by, logged_by, depth, survey values, page or
    ''' rectangle. Those keep their field defaults in the copy. Numbers are read as Double, so no
    ''' string conversion happens here.
    ''' </summary>
    Private Sub New(Orriginal_Merged_Item As Merged_Item)
        ' Merged
        _from = Orriginal_Merged_Item.Merged_From
        ' The copy constructor reads values through the public getters, not the fields. A change
        ' to a getter would therefore also change what a clone receives.
        _to = Orriginal_Merged_Item.Merged_To
        ' strat
        _strat_uom = Orriginal_Merged_Item.Merged_Strat_Uom
        _stratigraphy = Orriginal_Merged_Item.Merged_Stratigraphy
        _stratigraphy_no = Orriginal_Merged_Item.Merged_Stratigraphy_No
        ' recovery
        _recovery_remarks = Orriginal_Merged_Item.Merged_Recovery_Remarks
        ' This step copies a Double to a Double with no text in between, so the clone's value
        ' matches the original bit for bit.
        _recovery_core_length = Orriginal_Merged_Item.Merged_Recovery_Core_Length
        _recovery_uom = Orriginal_Merged_Item.Merged_Recovery_Uom
        ' geology
        _geology_core_bearing = Orriginal_Merged_Item.Merged_Geology_Core_Bearing
        ' The angle is copied as the already parsed Double. A clone never depends on the current
        ' culture, even when the culture differs from the one used at construction.
        _geology_core_bearing_angle = Orriginal_Merged_Item.Merged_Geology_Core_Bearing_Angle
        _geologist = Orriginal_Merged_Item.Merged_Geologist
        _lithology = Orriginal_Merged_Item.Merged_Lithology
        _geology_reef = Orriginal_Merged_Item.Merged_Geology_Reef
        _geology_reef_color = Orriginal_Merged_Item.Merged_Geology_Reef_Color
        _geology_reef_name = Orriginal_Merged_Item.Merged_Geology_Reef_Name
        _geology_remarks = Orriginal_Merged_Item.Merged_Geology_Remarks
        _geology_specific_gravity = Orriginal_Merged_Item.Merged_Geology_Specific_Gravity
        _geology_uom = Orriginal_Merged_Item.Merged_Geology_Uom
        '' Core
        _core_remarks = Orriginal_Merged_Item.Merged_Core_Remarks
        _core_size = Orriginal_Merged_Item.Merged_Core_Size
        _core_survey_company = Orriginal_Merged_Item.Merged_Core_Survey_Company
        _core_uom = Orriginal_Merged_Item.Merged_Core_Uom
        _rod_type = Orriginal_Merged_Item.Merged_Rod_Type
        '' Assay
        _assay_reef = Orriginal_Merged_Item.Merged_Assay_Reef
        _assay_reef_color = Orriginal_Merged_Item.Merged_Assay_Reef_Color
        _assay_reef_name = Orriginal_Merged_Item.Merged_Assay_Reef_Name
        ' The raw grades are copied directly. Together with the unit copied just below, this keeps
        ' the clone's formatted strings identical to the original's.
        _assay_copper = Orriginal_Merged_Item.Merged_Assay_Copper
        _assay_gold = Orriginal_Merged_Item.Merged_Assay_Gold
        _assay_silver = Orriginal_Merged_Item.Merged_Assay_Silver
        _assay_uranium = Orriginal_Merged_Item.Merged_Assay_Uranium
        ' The unit is copied after the grades, and the order does not matter. The formatted assay
        ' properties are computed on read, so nothing depends on which field is filled first.
        _assay_uom = Orriginal_Merged_Item.Merged_UOM
    End Sub

    ''' <summary>
    ''' Returns a new instance filled by the copy constructor. Passing Nothing throws
    ''' NullReferenceException on the first property read.
    ''' </summary>
    Public Shared Function Clone(Orriginal_Merged_Item As Merged_Item) As Merged_Item
        ' Clone is the only route to the private copy constructor. The copy shares string
        ' references with the source, but strings cannot be changed in place, so setting a
        ' property on one item replaces its own reference and leaves the other item's value
        ' unchanged.
        Return New Merged_Item(Orriginal_Merged_Item)
    End Function

    ''' <summary>
    ''' Builds one merged interval from the separate log items. Every item argument must be
    ''' non-Nothing, because each is dereferenced while the argument list is built.
    ''' </summary>
    Public Shared Function Generate(borehole_id As String, surface_borehole As Boolean, collar_x As Single, collar_y As Single, collar_z As Single, _
                                    item_from As Single, item_to As Single, farm As String, drilled_by As String, _
                                    logged_by As String, assay As Assay_Item, core As Core_Item, geology As Geology_Item, recovery As Recovery_Item, stratigraphy As Stratigraphy_Item) As Merged_Item
        ' Arguments are positional and many are String, so swapping two of them still compiles.
        ' The order here must track the constructor's parameter list exactly. item_from and
        ' item_to are Single passed to String parameters: they are turned into text and then
        ' parsed back to Double. For example, 12.3F becomes "12.3" and then 12.3, whereas direct
        ' widening would give 12.300000190734863. Text and parse both use the current culture, so
        ' the round trip holds on any culture.
        Return New Merged_Item(borehole_id, surface_borehole, collar_x, collar_y, collar_z, _
                               item_from, item_to, stratigraphy.Strat_Uom, stratigraphy.Stratigraphy, stratigraphy.Stratigraphy_No, recovery.Recovery_Remarks, recovery.Recovery_Core_Length, recovery.Recovery_Uom, _
                               geology.Geology_Core_Bearing, geology.Geology_Core_Bearing_Angle, geology.Geology_Geologist, geology.Geology_Lithology, _
                               geology.Geology_Reef, geology.Geology_Reef_Color, geology.Geology_Reef_Name, geology.Geology_Remarks, geology.Geology_Specific_Gravity, _
                               geology.Unit_No, geology.Grade, geology.Bottom_Contact, geology.Ssf_Max_Size, geology.Colour, _
                               geology.Maturity, geology.Pebble_Max_Size, geology.Roundness, geology.Sorting, geology.Packing, geology.Assemblage, _
                               geology.Composition, geology.Mineral_Type, geology.Mineral_Max_Size, geology.Occurence, geology.Position, _
                               geology.Amount, geology.Unit_Grade, geology.Zone, farm, drilled_by, logged_by, _
                               geology.Geology_Uom, core.Core_Remarks, core.Core_Size, core.Core_Survey_Company, core.Core_Uom, core.Core_Rod_Type, _
                               assay.Assay_Reef, assay.Assay_Reef_Color, assay.Assay_Reef_Name, assay.Assay_Copper, assay.Assay_Gold, assay.Assay_Silver, _
                               assay.Assay_Uranium, assay.Assay_UOM)
    End Function

#End Region ' Constructor

End Class
