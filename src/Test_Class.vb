''' <summary>
''' Holds three strings, a number and a DataSet behind read-only properties that all carry the same
''' Display_Property(True, Page_Item) attribute. The four-argument constructor sets the scalars and
''' leaves Var_5 as the new, empty DataSet from its initializer. The reader constructor instead maps
''' each absent or DBNull scalar column to an empty string or 0, and converts Var_4 implicitly, so
''' non-numeric data there throws InvalidCastException. It rebuilds Var_5 by passing the column's
''' text to ReadXml through a StringReader. Test_Parent builds eleven instances through the
''' four-argument constructor.
''' </summary>
Public Class Test_Class
    Private _var_1 As String = String.Empty
    Private _var_2 As String = String.Empty
    Private _var_3 As String = String.Empty
    Private _var_4 As Double = 0
    Private _var_5 As New DataSet

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Var_1 As String
        Get
            Return _var_1
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Var_2 As String
        Get
            Return _var_2
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Var_3 As String
        Get
            Return _var_3
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Var_4 As Double
        Get
            Return _var_4
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Var_5 As DataSet
        Get
            Return _var_5
        End Get
    End Property

    Public Sub New(ByVal var1 As String, ByVal var2 As String, ByVal var3 As String, ByVal var4 As Double)
        MyBase.New()
        _var_1 = var1
        _var_2 = var2
        _var_3 = var3
        _var_4 = var4
    End Sub


    Public Sub New(ByVal data_reader As SqlClient.SqlDataReader)

        If Not data_reader.FieldExists("Var_1") Then
            _var_1 = String.Empty
        ElseIf data_reader.Item("Var_1") Is DBNull.Value Then
            _var_1 = String.Empty
        Else
            _var_1 = data_reader.Item("Var_1")
        End If

        If Not data_reader.FieldExists("Var_2") Then
            _var_2 = String.Empty
        ElseIf data_reader.Item("Var_2") Is DBNull.Value Then
            _var_2 = String.Empty
        Else
            _var_2 = data_reader.Item("Var_2")
        End If

        If Not data_reader.FieldExists("Var_3") Then
            _var_3 = String.Empty
        ElseIf data_reader.Item("Var_3") Is DBNull.Value Then
            _var_3 = String.Empty
        Else
            _var_3 = data_reader.Item("Var_3")
        End If

        If Not data_reader.FieldExists("Var_4") Then
            _var_4 = 0
        ElseIf data_reader.Item("Var_4") Is DBNull.Value Then
            _var_4 = 0
        Else
            _var_4 = data_reader.Item("Var_4")
        End If

        ' A missing or null Var_5 sets it to Nothing, so rows loaded from a reader may have no
        ' DataSet. Otherwise the column holds the DataSet as the XML that DataSet.GetXml writes.
        If Not data_reader.FieldExists("Var_5") Then
            _var_5 = Nothing
        ElseIf data_reader.Item("Var_5") Is DBNull.Value Then
            _var_5 = Nothing
        Else
            _var_5 = New DataSet
            _var_5.ReadXml(New IO.StringReader(data_reader.Item("Var_5")))
        End If
    End Sub

End Class
