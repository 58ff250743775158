' Records one survey reading: a depth kept as text, its unit, bearing, dip, magnetic declination,
' an up flag and the company name. An item is either filled from a SqlDataReader row or left at
' its defaults by the empty constructor and then set through the properties. In a reader row, each
' missing or DBNull column leaves the field's default. Each instance carries a GUID string created
' with it and replaced by Gen_New_Guid.
Imports System.Xml.Serialization
Imports System.Drawing

Public Class Survey_Item
    ''' <summary>
    ''' Created per instance, so two items loaded from identical rows still have different values.
    ''' </summary>
    Private _survey_guid As String = Guid.NewGuid().ToString()
    ''' <summary>
    ''' Depth is held as a String, so a numeric column value is stored in its text form rather than
    ''' as a number.
    ''' </summary>
    Private _depth As String = String.Empty
    Private _survey_uom As String = String.Empty
    Private _survey_bearing As Double = 0
    Private _dip As Double = 0
    Private _magnetic_declination As Double = 0
    Private _survey_up As Boolean = False
    Private _survey_company As String = String.Empty
    Private _page As Integer = 0
    Private _section As Integer = 0
    Private _rectangle As Rectangle = Rectangle.Empty
    Private _white_space As Integer = 0
    Private _margin As Integer = 0
    Private _blank As Boolean = False

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Depth As String
        Get
            Return _depth
        End Get
        Set(ByVal value As String)
            _depth = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Column)> _
    Public Property Survey_Uom As String
        Get
            Return _survey_uom
        End Get
        Set(ByVal value As String)
            _survey_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Survey_Bearing As Double
        Get
            Return _survey_bearing
        End Get
        Set(ByVal value As Double)
            _survey_bearing = value
        End Set
    End Property

    ''' <summary>
    ''' Dip is the one property tagged Item_Type.DataGraph; Survey_Uom uses Column and the rest use
    ''' Data.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.DataGraph)> _
    Public Property Dip As Double
        Get
            Return _dip
        End Get
        Set(ByVal value As Double)
            _dip = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Magnetic_Declination As Double
        Get
            Return _magnetic_declination
        End Get
        Set(ByVal value As Double)
            _magnetic_declination = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Survey_Up As Boolean
        Get
            Return _survey_up
        End Get
        Set(ByVal value As Boolean)
            _survey_up = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Survey_Company As String
        Get
            Return _survey_company
        End Get
        Set(ByVal value As String)
            _survey_company = value
        End Set
    End Property

    ''' <summary>
    ''' Blank is the only property marked Display_Property(False); every data property uses True
    ''' with Page_Item.
    ''' </summary>
    <Display_Property(False), Section_Type(Item_Type.Data)> _
    Public Property Blank As Boolean
        Get
            Return _blank
        End Get
        Set(ByVal value As Boolean)
            _blank = value
        End Set
    End Property

    ''' <summary>
    ''' A column that is absent or DBNull leaves the numeric fields at 0, Survey_Up at False and the
    ''' text fields empty.
    ''' </summary>
    Public Sub New(ByVal data_reader As SqlClient.SqlDataReader)

        If Not data_reader.FieldExists("Depth") Then
            _depth = String.Empty
        ElseIf data_reader.Item("Depth") Is DBNull.Value Then
            _depth = String.Empty
        Else
            ' The value converts implicitly, so a numeric column is turned into its string form.
            _depth = data_reader.Item("Depth")
        End If

        If Not data_reader.FieldExists("Survey_Uom") Then
            _survey_uom = String.Empty
        ElseIf data_reader.Item("Survey_Uom") Is DBNull.Value Then
            _survey_uom = String.Empty
        Else
            _survey_uom = data_reader.Item("Survey_Uom")
        End If

        If Not data_reader.FieldExists("Survey_Bearing") Then
            _survey_bearing = 0
        ElseIf data_reader.Item("Survey_Bearing") Is DBNull.Value Then
            _survey_bearing = 0
        Else
            ' Implicit conversion to Double; a value that cannot convert, such as non-numeric
            ' text, throws InvalidCastException.
            _survey_bearing = data_reader.Item("Survey_Bearing")
        End If

        If Not data_reader.FieldExists("Dip") Then
            _dip = 0
        ElseIf data_reader.Item("Dip") Is DBNull.Value Then
            _dip = 0
        Else
            _dip = data_reader.Item("Dip")
        End If

        If Not data_reader.FieldExists("Magnetic_Declination") Then
            _magnetic_declination = 0
        ElseIf data_reader.Item("Magnetic_Declination") Is DBNull.Value Then
            _magnetic_declination = 0
        Else
            _magnetic_declination = data_reader.Item("Magnetic_Declination")
        End If

        If Not data_reader.FieldExists("Survey_Up") Then
            _survey_up = False
        ElseIf data_reader.Item("Survey_Up") Is DBNull.Value Then
            _survey_up = False
        Else
            ' Implicit conversion to Boolean: a bit column maps directly, and a numeric value is
            ' True when non-zero, e.g. 2 gives True and 0 gives False.
            _survey_up = data_reader.Item("Survey_Up")
        End If

        If Not data_reader.FieldExists("Survey_Company") Then
            _survey_company = String.Empty
        ElseIf data_reader.Item("Survey_Company") Is DBNull.Value Then
            _survey_company = String.Empty
        Else
            _survey_company = data_reader.Item("Survey_Company")
        End If
    End Sub

    ''' <summary>
    ''' Leaves every field at its initializer: zeros, empty strings, False and a new GUID.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Replaces only the GUID; no data or layout field changes.
    ''' </summary>
    Public Sub Gen_New_Guid()
        _survey_guid = Guid.NewGuid().ToString()
    End Sub
End Class
