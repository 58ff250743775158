' Loads mineral colour ranges from the database and maps a mineral and a numeric value to a
' display colour. Mineral_Color_List fills itself in its constructor by running the stored
' procedure spGetColorRanges_Logsheet on Database.Connection. Each returned row becomes a
' Mineral_Color, which reads its columns with absent-or-null defaults. Get_Color then scans the
' loaded ranges for the requested mineral and returns the colour of the first range that holds the
' value, otherwise a fallback.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing

''' <summary>
''' Read-only after construction: all four values are set only from a reader row.
''' </summary>
Public Class Mineral_Color
    Dim _mineral As String
    Dim _color As Color
    Dim _value_start As Single
    Dim _value_end As Single
    ''' <summary>
    ''' mineral
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>String</remarks>
    <Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Mineral() As String
        Get
            Return _mineral
        End Get
    End Property
    ''' <summary>
    ''' color
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Color</remarks>
    <Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Color() As Color
        Get
            Return _color
        End Get
    End Property
    ''' <summary>
    ''' value_start
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Single</remarks>
    <Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Value_Start() As Single
        Get
            Return _value_start
        End Get
    End Property
    ''' <summary>
    ''' value_end
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Single</remarks>
    <Display_Property(True, Display_Type.Page_Item)> Public ReadOnly Property Value_End() As Single
        Get
            Return _value_end
        End Get
    End Property

    ''' <summary>
    ''' Defaults are assigned first and then overwritten by the column checks below. The reader must
    ''' already be positioned on a row.
    ''' </summary>
    Public Sub New(ByVal data_reader As SqlDataReader)
        _mineral = String.Empty
        _color = Color.Empty
        _value_start = 0.0
        _value_end = 0.0
        '
        'mineral
        '
        If Not BoreholeDataExtentions.FieldExists(data_reader, "Mineral") Then
            _mineral = String.Empty
        ElseIf data_reader.Item("Mineral") Is DBNull.Value Then
            _mineral = String.Empty
        Else
            _mineral = CType(data_reader("Mineral"), String)
        End If
        '
        'color
        '
        If Not BoreholeDataExtentions.FieldExists(data_reader, "Color") Then
            _color = Color.Empty
        ElseIf data_reader.Item("Color") Is DBNull.Value Then
            _color = Color.Empty
        Else
            ' The Color column is read as a 32-bit ARGB integer. A value that CType cannot turn
            ' into an Integer is caught and gives Color.Empty, so the row still loads.
            Try
                _color = Color.FromArgb((CType(data_reader("Color"), Integer)))
            Catch
                _color = Color.Empty
            End Try
        End If
        '
        'value_start
        '
        If Not BoreholeDataExtentions.FieldExists(data_reader, "Value_Start") Then
            _value_start = 0.0
        ElseIf data_reader.Item("Value_Start") Is DBNull.Value Then
            _value_start = 0.0
        Else
            ' Unlike Color, a start or end that cannot convert to Single is not caught. The
            ' exception leaves PopulateMembers and ends the whole load.
            _value_start = CType(data_reader("Value_Start"), Single)
        End If
        '
        'value_end
        '
        If Not BoreholeDataExtentions.FieldExists(data_reader, "Value_End") Then
            _value_end = 0.0
        ElseIf data_reader.Item("Value_End") Is DBNull.Value Then
            _value_end = 0.0
        Else
            _value_end = CType(data_reader("Value_End"), Single)
        End If
    End Sub
End Class
Public Class Mineral_Color_List
    Inherits Generic.List(Of Mineral_Color)
    ''' <summary>
    ''' _isEmpty is set when the connection cannot be opened or the procedure returns no rows, and
    ''' Get_Color checks it first. _length counts the rows added, so it matches Count.
    ''' </summary>
    Dim _isEmpty As Boolean = False
    Dim _length As Integer = 0
    Public Sub New()
        MyBase.New()
        Retrieve_Data()
    End Sub
    Private Sub Retrieve_Data()
        Dim con As New SqlConnection(Database.Connection)
        Dim command As SqlCommand
        Dim data_reader As SqlDataReader
        Try
            con.Open()
        Catch e As Exception
            ' A connection that cannot be opened is not reported: the list stays empty and
            ' Get_Color returns Color.Empty.
            _isEmpty = True
            Return
        End Try
        command = con.CreateCommand
        command.CommandType = CommandType.StoredProcedure

        command.CommandText = "[spGetColorRanges_Logsheet]"
        ' An exception from ExecuteReader or from reading rows is not caught here. Finally closes
        ' the connection, and the exception then propagates out of the constructor.
        Try
            data_reader = command.ExecuteReader
            PopulateMembers(data_reader)
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub PopulateMembers(ByVal dr As SqlDataReader)
        ' With no rows, every query returns Color.Empty, the same result as a failed connection.
        ' In a loaded list, an unmatched value or mineral gives Transparent instead, so the two
        ' results differ.
        If Not dr.HasRows Then
            _isEmpty = True
        Else
            While dr.Read
                Add(New Mineral_Color(dr))
                _length += 1
            End While
            dr.Close()
        End If
    End Sub
    Public Function Get_Color(ByVal Mineral As String, ByVal value As Single) As Color
        With Me
            If _isEmpty Then
                Return Color.Empty
            End If
            ' An index of -1 means no range of this mineral has been seen.
            Dim min As Single = 0, min_index As Integer = -1, max As Single = 0, max_index As Integer = -1
            ' Ranges are checked in the order the procedure returned them, and the first range
            ' that holds the value wins. Both ends are inclusive: with 1-5 red listed before 5-10
            ' blue, a value of 5 gives red.
            For Each item As Mineral_Color In Me
                ' max starts at 0 and is replaced only by a strictly greater end. So ties keep the
                ' earlier range, and a mineral whose ends are all 0 or below never sets max_index.
                If item.Mineral = Mineral And item.Value_End > max Then
                    max = item.Value_End
                    ' IndexOf searches from the start of the list for this same object, so each
                    ' update is a linear search.
                    max_index = Me.IndexOf(item)
                End If
                ' The min_index = -1 test lets the mineral's first range set min even when its
                ' start is above 0. Later ranges replace it only with a strictly smaller start, so
                ' ties keep the earlier range.
                If item.Mineral = Mineral And (min_index = -1 Or item.Value_Start < min) Then
                    min = item.Value_Start
                    min_index = Me.IndexOf(item)
                End If
                If item.Mineral = Mineral And item.Value_Start <= value And item.Value_End >= value Then
                    Return item.Color
                End If
            Next
            ' No range contained the value. Zero gives Transparent. A value below this
            ' mineral's lowest start takes that range's colour, and one above its highest end
            ' takes that range's colour. A value in a gap between ranges gives Transparent.
            ' With 1-5 red and 5-10 blue, 0.5 gives red and 12 gives blue. A mineral with no
            ' ranges gives Transparent.
            If value = 0 Then
                Return System.Drawing.Color.Transparent
            ElseIf min_index <> -1 And value < min Then
                Return Item(min_index).Color
            ElseIf max_index <> -1 And value > max Then
                Return Item(max_index).Color
            Else
                Return Color.Transparent
            End If
        End With
    End Function
End Class
