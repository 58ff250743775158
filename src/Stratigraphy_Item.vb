' Describes one stratigraphy interval: a from and to depth, a unit, and the stratigraphy text and
' number. It also holds layout state (page, rectangle, cloned and blank flags) that only the
' property setters change. An item comes from a SqlDataReader row, from the empty constructor, or
' as a copy of another item through Clone. Each instance gets its own GUID string when created,
' and Gen_New_Guid replaces it on request.
Imports System.Xml.Serialization
Imports System.Drawing

Public Class Stratigraphy_Item
    ''' <summary>
    ''' Assigned at construction, so a cloned item gets a fresh value rather than its source's.
    ''' </summary>
    Private _strat_guid As String = Guid.NewGuid().ToString()
    Private _strat_from As Double = 0
    Private _strat_to As Double = 0
    Private _strat_uom As String = String.Empty
    Private _stratigraphy As String = String.Empty
    Private _stratigraphy_no As String = String.Empty
    Private _page As Integer = 0
    Private _section As Integer = 0
    ''' <summary>
    ''' Starts as Rectangle.Empty; only the Rect setter changes it.
    ''' </summary>
    Private _rectangle As Rectangle = Rectangle.Empty
    Private _white_space As Integer = 0
    Private _margin As Integer = 0
    Private _cloned As Boolean = False
    Private _blank As Boolean = False

    ''' <summary>
    ''' Strat_From and Strat_To are plain doubles with no check that From is below To.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Profile)> _
    Public Property Strat_From As Double
        Get
            Return _strat_from
        End Get
        Set(ByVal value As Double)
            _strat_from = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Profile)> _
    Public Property Strat_To As Double
        Get
            Return _strat_to
        End Get
        Set(ByVal value As Double)
            _strat_to = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Column)> _
    Public Property Strat_Uom As String
        Get
            Return _strat_uom
        End Get
        Set(ByVal value As String)
            _strat_uom = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Stratigraphy As String
        Get
            Return _stratigraphy
        End Get
        Set(ByVal value As String)
            _stratigraphy = value
        End Set
    End Property

    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data)> _
    Public Property Stratigraphy_No As String
        Get
            Return _stratigraphy_no
        End Get
        Set(ByVal value As String)
            _stratigraphy_no = value
        End Set
    End Property

    <Display_Property(False), Section_Type(Item_Type.Data)> _
    Public Property Page As Integer
        Get
            Return _page
        End Get
        Set(ByVal value As Integer)
            _page = value
        End Set
    End Property

    <Display_Property(False), Section_Type(Item_Type.Data)> _
    Public Property Rect As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property

    <Display_Property(False), Section_Type(Item_Type.Data)> _
    Public Property Cloned As Boolean
        Get
            Return _cloned
        End Get
        Set(ByVal value As Boolean)
            _cloned = value
        End Set
    End Property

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
    ''' Each column is optional: a missing column or DBNull leaves the default 0 or empty string, so
    ''' a partial result set still yields an item.
    ''' </summary>
    Public Sub New(ByVal data_reader As SqlClient.SqlDataReader)

        If Not data_reader.FieldExists("Strat_From") Then
            _strat_from = 0
        ElseIf data_reader.Item("Strat_From") Is DBNull.Value Then
            _strat_from = 0
        Else
            ' The Object value is converted implicitly, so a numeric column of any type becomes a
            ' Double. A value that cannot convert, such as non-numeric text, throws
            ' InvalidCastException.
            _strat_from = data_reader.Item("Strat_From")
        End If

        If Not data_reader.FieldExists("Strat_To") Then
            _strat_to = 0
        ElseIf data_reader.Item("Strat_To") Is DBNull.Value Then
            _strat_to = 0
        Else
            _strat_to = data_reader.Item("Strat_To")
        End If

        If Not data_reader.FieldExists("Strat_Uom") Then
            _strat_uom = String.Empty
        ElseIf data_reader.Item("Strat_Uom") Is DBNull.Value Then
            _strat_uom = String.Empty
        Else
            ' Non-text columns are converted to their string form, e.g. a numeric 3 becomes "3".
            _strat_uom = data_reader.Item("Strat_Uom")
        End If

        If Not data_reader.FieldExists("Stratigraphy") Then
            _stratigraphy = String.Empty
        ElseIf data_reader.Item("Stratigraphy") Is DBNull.Value Then
            _stratigraphy = String.Empty
        Else
            _stratigraphy = data_reader.Item("Stratigraphy")
        End If

        If Not data_reader.FieldExists("Stratigraphy_No") Then
            _stratigraphy_no = String.Empty
        ElseIf data_reader.Item("Stratigraphy_No") Is DBNull.Value Then
            _stratigraphy_no = String.Empty
        Else
            _stratigraphy_no = data_reader.Item("Stratigraphy_No")
        End If

    End Sub

    ''' <summary>
    ''' Copies only the five data values. Page, rectangle and the cloned and blank flags stay at
    ''' their defaults, and the GUID is new.
    ''' </summary>
    Private Sub New(ByVal Orriginal_Stratigraphy_Item As Stratigraphy_Item)
        _strat_from = Orriginal_Stratigraphy_Item.Strat_From
        _strat_to = Orriginal_Stratigraphy_Item.Strat_To
        _strat_uom = Orriginal_Stratigraphy_Item.Strat_Uom
        _stratigraphy = Orriginal_Stratigraphy_Item.Stratigraphy
        _stratigraphy_no = Orriginal_Stratigraphy_Item.Stratigraphy_No
    End Sub

    ''' <summary>
    ''' This is the only way to reach the private copy constructor. It does not set Cloned, so
    ''' callers that need the flag must set it on the result.
    ''' </summary>
    Public Shared Function Clone(ByVal Orriginal_Stratigraphy_Item As Stratigraphy_Item) As Stratigraphy_Item
        Return New Stratigraphy_Item(Orriginal_Stratigraphy_Item)
    End Function

    ''' <summary>
    ''' Leaves every field at its initializer, including a new GUID.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Replaces the identifier with a new random GUID string; no other field changes.
    ''' </summary>
    Public Sub Gen_New_Guid()
        _strat_guid = Guid.NewGuid().ToString()
    End Sub
End Class
