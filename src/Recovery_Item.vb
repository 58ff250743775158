' Holds one recovery interval of a borehole: from and to depths, a unit of measure, a core length
' and remarks, together with layout state (page, rectangle, cloned and blank flags). Instances
' come from a SqlDataReader row, from the parameterless constructor with every value at its
' default, or from Clone, which copies only the five recovery values. Every instance gets its own
' GUID string from a field initializer, and Gen_New_Guid replaces it. Reading a row tolerates
' missing and null columns by falling back to zero or an empty string.
Imports System
Imports System.Data.SqlClient
Imports System.Drawing

Public Class Recovery_Item
    ''' <summary>
    ''' Assigned when the object is created, so an instance returned by Clone gets its own GUID
    ''' rather than the original's.
    ''' </summary>
    Dim _recovery_guid As String = System.Guid.NewGuid.ToString
    Dim _recovery_from As Double = 0.0
    Dim _recovery_to As Double = 0.0
    Dim _recovery_uom As String = String.Empty
    Dim _recovery_core_length As Double = 0.0
    Dim _recovery_remarks As String = String.Empty
    ''' <summary>
    ''' The setters store any value as given; no ordering between Recovery_From and Recovery_To is
    ''' checked here.
    ''' </summary>
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Profile, Graph_Type.Profile)> Public Property Recovery_From() As Double
        Get
            Return _recovery_from
        End Get
        Set(ByVal value As Double)
            _recovery_from = value
        End Set
    End Property
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Profile, Graph_Type.Profile)> Public Property Recovery_To() As Double
        Get
            Return _recovery_to
        End Get
        Set(ByVal value As Double)
            _recovery_to = value
        End Set
    End Property
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Column, Graph_Type.None)> Public Property Recovery_Uom() As String
        Get
            Return _recovery_uom
        End Get
        Set(ByVal value As String)
            _recovery_uom = value
        End Set
    End Property
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.DataGraph, Graph_Type.LineHistogram)> Public Property Recovery_Core_Length() As Double
        Get
            Return _recovery_core_length
        End Get
        Set(ByVal value As Double)
            _recovery_core_length = value
        End Set
    End Property
    <Display_Property(True, Display_Type.Page_Item), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Recovery_Remarks() As String
        Get
            Return _recovery_remarks
        End Get
        Set(ByVal value As String)
            _recovery_remarks = value
        End Set
    End Property
    Dim _page As Integer = 0
    Dim _section As Integer = 0
    <Display_Property(False, Display_Type.None), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Page() As Integer
        Get
            Return _page
        End Get
        Set(ByVal value As Integer)
            _page = value
        End Set
    End Property
    ''' <summary>
    ''' Rectangle is a structure, so Rect returns a copy: changing fields of the returned value does
    ''' not change _rectangle until it is assigned back through the setter.
    ''' </summary>
    Dim _rectangle As Rectangle = New Rectangle
    <Display_Property(False, Display_Type.None), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Rect() As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property
    Dim _white_space As Integer = 0
    Dim _margin As Integer = 0
    Dim _cloned As Boolean = False
    <Display_Property(False, Display_Type.None), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Cloned() As Boolean
        Get
            Return _cloned
        End Get
        Set(ByVal value As Boolean)
            _cloned = value
        End Set
    End Property
    Dim _blank As Boolean = False
    <Display_Property(False, Display_Type.None), Section_Type(Item_Type.Data, Graph_Type.None)> Public Property Blank() As Boolean
        Get
            Return _blank
        End Get
        Set(ByVal value As Boolean)
            _blank = value
        End Set
    End Property
    'database constructor
    Public Sub New(ByVal data_reader As SqlDataReader)
        '
        'recovery_from
        '
        If Not FieldExists(data_reader, "Recovery_From") Then
            ' Every column follows the same three-way rule. An absent or DBNull column gives 0.0
            ' or String.Empty. A value that CType cannot convert to the field's type raises
            ' InvalidCastException, and construction fails.
            _recovery_from = 0.0
        ElseIf data_reader.Item("Recovery_From") Is DBNull.Value Then
            _recovery_from = 0.0
        Else
            ' The reader must already be positioned on a row, because this constructor never calls
            ' Read.
            _recovery_from = CType(data_reader("Recovery_From"), Double)
        End If
        '
        'recovery_to
        '
        If Not FieldExists(data_reader, "Recovery_To") Then
            _recovery_to = 0.0
        ElseIf data_reader.Item("Recovery_To") Is DBNull.Value Then
            _recovery_to = 0.0
        Else
            _recovery_to = CType(data_reader("Recovery_To"), Double)
        End If
        '
        'recovery_uom
        '
        If Not FieldExists(data_reader, "Recovery_Uom") Then
            _recovery_uom = String.Empty
        ElseIf data_reader.Item("Recovery_Uom") Is DBNull.Value Then
            _recovery_uom = String.Empty
        Else
            ' CType to String also turns a numeric column value into its text, so a numeric
            ' Recovery_Uom column does not fail.
            _recovery_uom = CType(data_reader("Recovery_Uom"), String)
        End If
        '
        'recovery_core_length
        '
        If Not FieldExists(data_reader, "Recovery_Core_Length") Then
            _recovery_core_length = 0.0
        ElseIf data_reader.Item("Recovery_Core_Length") Is DBNull.Value Then
            _recovery_core_length = 0.0
        Else
            _recovery_core_length = CType(data_reader("Recovery_Core_Length"), Double)
        End If
        '
        'recovery_remarks
        '
        If Not FieldExists(data_reader, "Recovery_Remarks") Then
            _recovery_remarks = String.Empty
        ElseIf data_reader.Item("Recovery_Remarks") Is DBNull.Value Then
            _recovery_remarks = String.Empty
        Else
            _recovery_remarks = CType(data_reader("Recovery_Remarks"), String)
        End If
    End Sub
    ''' <summary>
    ''' Reachable only through Clone. Page, Rect, Cloned and Blank keep their initial values in the
    ''' copy, and the GUID comes from the field initializer.
    ''' </summary>
    Private Sub New(ByVal Orriginal_Recovery_Item As Recovery_Item)
        _recovery_from = Orriginal_Recovery_Item.Recovery_From
        _recovery_to = Orriginal_Recovery_Item.Recovery_To
        _recovery_remarks = Orriginal_Recovery_Item.Recovery_Remarks
        _recovery_core_length = Orriginal_Recovery_Item.Recovery_Core_Length
        _recovery_uom = Orriginal_Recovery_Item.Recovery_Uom
    End Sub
    ''' <summary>
    ''' Passing Nothing raises NullReferenceException as soon as the private constructor reads the
    ''' first property.
    ''' </summary>
    Public Shared Function Clone(ByVal Orriginal_Recovery_Item As Recovery_Item) As Recovery_Item
        Return New Recovery_Item(Orriginal_Recovery_Item)
    End Function
    ''' <summary>
    ''' Every field keeps its initializer: zero depths and length, empty strings, an empty rectangle
    ''' and a fresh GUID.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Gives an existing instance, such as one returned by Clone, a new GUID string without
    ''' touching any other field.
    ''' </summary>
    Public Sub Gen_New_Guid()
        _recovery_guid = System.Guid.NewGuid.ToString
    End Sub

End Class
