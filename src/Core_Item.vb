' Holds one core run read from a database row: its from/to depths, unit, size, survey company,
' remarks and rod type. It also holds page, rectangle and flag fields that the printing code fills
' in later. The reader constructor fills each data field from its column or falls back to a
' default. Clone copies only the seven data fields, so a copy starts with default printing fields
' and False flags. Every instance gets a new GUID string when it is constructed, and Gen_New_Guid
' can replace it afterwards.
Imports System.Data.SqlClient
Imports System.Drawing

Public Class Core_Item

    ''' <summary>
    ''' This initializer runs in every constructor, Clone included, so a copy never shares its
    ''' source's GUID.
    ''' </summary>
    Private _core_guid As String = Guid.NewGuid.ToString
    Private _core_from As Double = 0D
    Private _core_to As Double = 0D
    Private _core_uom As String = String.Empty
    Private _core_size As Double = 0D
    Private _core_survey_company As String = String.Empty
    Private _core_remarks As String = String.Empty
    Private _rod_type As String = String.Empty


    'Unique to this item, allows sorting by page on each created page

    'Printing Related 
    Private _page As Integer = 0
    Private _section As Integer = 0
    ''' <summary>
    ''' Stays Rectangle.Empty until the Rect setter is called.
    ''' </summary>
    Private _rectangle As Rectangle = Rectangle.Empty
    Private _white_space As Integer = 0
    Private _margin As Integer = 0

    ' Used to flag items which do not have start/end values
    Private _cloned As Boolean = False
    ''' <summary>
    ''' Cloned and Blank start False in every constructor, Clone included; only their setters change
    ''' them.
    ''' </summary>
    Private _blank As Boolean = False


    <Section_Type(Item_Type.Profile, Graph_Type.Profile)> _
    <Display_Property(False, Display_Type.Page_Item)> _
    Public Property Core_From() As Double
        Get
            Return _core_from
        End Get
        Set(ByVal value As Double)
            _core_from = value
        End Set
    End Property

    <Section_Type(Item_Type.Profile, Graph_Type.Profile)> _
    <Display_Property(False, Display_Type.Page_Item)> _
    Public Property Core_To() As Double
        Get
            Return _core_to
        End Get
        Set(ByVal value As Double)
            _core_to = value
        End Set
    End Property

    <Section_Type(Item_Type.Column, Graph_Type.None)> _
    <Display_Property(False, Display_Type.Page_Item)> _
    Public Property Core_Uom() As String
        Get
            Return _core_uom
        End Get
        Set(ByVal value As String)
            _core_uom = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(True, Display_Type.Page_Item)> _
    Public Property Core_Size() As Double
        Get
            Return _core_size
        End Get
        Set(ByVal value As Double)
            _core_size = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(True, Display_Type.Page_Item)> _
    Public Property Core_Survey_Company() As String
        Get
            Return _core_survey_company
        End Get
        Set(ByVal value As String)
            _core_survey_company = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(True, Display_Type.Page_Item)> _
    Public Property Core_Remarks() As String
        Get
            Return _core_remarks
        End Get
        Set(ByVal value As String)
            _core_remarks = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(True, Display_Type.Page_Item)> _
    Public Property Core_Rod_Type() As String
        Get
            Return _rod_type
        End Get
        Set(ByVal value As String)
            _rod_type = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0; nothing in this class assigns a page except this setter.
    ''' </summary>
    <Section_Type(Item_Type.Data, Graph_Type.None)> _
   <Display_Property(False, Display_Type.None)> _
    Public Property Page() As Integer
        Get
            Return _page
        End Get
        Set(ByVal value As Integer)
            _page = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(False, Display_Type.None)> _
    Public Property Rect() As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(False, Display_Type.None)> _
    Public Property Cloned() As Boolean
        Get
            Return _cloned
        End Get
        Set(ByVal value As Boolean)
            _cloned = value
        End Set
    End Property

    <Section_Type(Item_Type.Data, Graph_Type.None)> _
    <Display_Property(False, Display_Type.None)> _
    Public Property Blank() As Boolean
        Get
            Return _blank
        End Get
        Set(ByVal value As Boolean)
            _blank = value
        End Set
    End Property


    ''' <summary>
    ''' Each column has three cases: the reader lacks the column (as FieldExists reports), the value
    ''' is DBNull, or a real value. The first two leave the numeric fields at 0 and the text fields
    ''' at String.Empty. Later code therefore never sees Nothing or DBNull.
    ''' </summary>
    Sub New(ByVal data_reader As SqlDataReader)
        With data_reader

            If Not .FieldExists("Core_From") Then
                _core_from = 0D
            ElseIf .Item("Core_From") Is DBNull.Value Then
                _core_from = 0D
            Else
                ' Item returns Object, and the assignment converts it to Double; for example an
                ' integer 12 in the row becomes 12.0. A value that can't convert, such as
                ' non-numeric text, throws here.
                _core_from = .Item("Core_From")
            End If

            If Not .FieldExists("Core_To") Then
                _core_to = 0D
            ElseIf .Item("Core_To") Is DBNull.Value Then
                _core_to = 0D
            Else
                _core_to = .Item("Core_To")
            End If

            If Not .FieldExists("Core_Uom") Then
                _core_uom = String.Empty
            ElseIf .Item("Core_Uom") Is DBNull.Value Then
                _core_uom = String.Empty
            Else
                _core_uom = .Item("Core_Uom")
            End If

            If Not .FieldExists("Core_Size") Then
                _core_size = 0D
            ElseIf .Item("Core_Size") Is DBNull.Value Then
                _core_size = 0D
            Else
                _core_size = .Item("Core_Size")
            End If

            If Not .FieldExists("Core_Survey_Company") Then
                _core_survey_company = String.Empty
            ElseIf .Item("Core_Survey_Company") Is DBNull.Value Then
                _core_survey_company = String.Empty
            Else
                _core_survey_company = .Item("Core_Survey_Company")
            End If

            If Not .FieldExists("Core_Remarks") Then
                _core_remarks = String.Empty
            ElseIf .Item("Core_Remarks") Is DBNull.Value Then
                _core_remarks = String.Empty
            Else
                _core_remarks = .Item("Core_Remarks")
            End If

            If Not .FieldExists("Rod_Type") Then
                _rod_type = String.Empty
            ElseIf .Item("Rod_Type") Is DBNull.Value Then
                _rod_type = String.Empty
            Else
                _rod_type = .Item("Rod_Type")
            End If

        End With
    End Sub

    ''' <summary>
    ''' Copies only the seven data fields. _page, _rectangle, _cloned and _blank keep their initial
    ''' values. The field initializer gives the copy a new GUID.
    ''' </summary>
    Private Sub New(ByVal Orriginal_Core_Item As Core_Item)
        ' Used to clone the core item
        _core_from = Orriginal_Core_Item.Core_From
        _core_to = Orriginal_Core_Item.Core_To
        _core_remarks = Orriginal_Core_Item.Core_Remarks
        _core_size = Orriginal_Core_Item.Core_Size
        _core_survey_company = Orriginal_Core_Item.Core_Survey_Company
        _core_uom = Orriginal_Core_Item.Core_Uom
        _rod_type = Orriginal_Core_Item.Core_Rod_Type

    End Sub

    ''' <summary>
    ''' Shared entry point for the private copy constructor, so callers outside the class can
    ''' duplicate an item without access to that constructor.
    ''' </summary>
    Public Shared Function Clone(ByVal Orriginal_Core_Item As Core_Item) As Core_Item
        Return New Core_Item(Orriginal_Core_Item)
    End Function

    ''' <summary>
    ''' Leaves every data field at its declared default: 0 for numbers, String.Empty for text.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Replaces the identifier set at construction with a new one.
    ''' </summary>
    Public Sub Gen_New_Guid()
        _core_guid = Guid.NewGuid.ToString
    End Sub

End Class
