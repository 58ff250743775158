' Builds one lithology entry (name, picture, colour) from the current row of an open SqlDataReader
' and exposes the values as read-only properties. Each column is read on its own, so a missing or
' NULL column still yields an object, with an empty name, no image or Color.Empty for that part.
' The caller owns the reader and must already have advanced it to a row.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO

Public Class Lithology_Image
    Private _lithology_name As String = String.Empty
    Private _lithology_image As Image
    Private _lithology_color As Color

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Lithology_Name() As String
        Get
            Return _lithology_name
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Lithology_Image() As Image
        Get
            Return _lithology_image
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Lithology_Color() As Color
        Get
            Return _lithology_color
        End Get
    End Property

    Public Sub New(ByVal data_reader As SqlDataReader)
        If Not FieldExists(data_reader, "Lithology_Name") Then
            _lithology_name = String.Empty
        ElseIf data_reader.Item("Lithology_Name") Is DBNull.Value Then
            _lithology_name = String.Empty
        Else
            _lithology_name = data_reader.Item("Lithology_Name")
        End If

        If Not FieldExists(data_reader, "Lithology_Image") Then
            _lithology_image = Nothing
        ElseIf data_reader.Item("Lithology_Image") Is DBNull.Value Then
            _lithology_image = Nothing
        Else
            ' With a Nothing buffer, GetBytes returns the field's total length. VB arrays take
            ' an upper bound, hence the -1: 1200 bytes gives bytes(1199), which holds 1200.
            Dim column As Integer = data_reader.GetOrdinal("Lithology_Image")
            Dim bytes(CInt(data_reader.GetBytes(column, 0, Nothing, 0, Int32.MaxValue) - 1)) As Byte
            data_reader.GetBytes(column, 0, bytes, 0, bytes.Length)

            ' Image.FromStream needs its source stream for the life of the image, so this stream
            ' is left open and is reachable only through the image.
            Dim data_stream As New IO.MemoryStream(bytes)

            _lithology_image = Drawing.Image.FromStream(data_stream)
        End If

        If Not FieldExists(data_reader, "Lithology_Color") Then
            _lithology_color = New Color
        ElseIf data_reader.Item("Lithology_Color") Is DBNull.Value Then
            _lithology_color = New Color
        Else
            ' The column is passed as an integer packing alpha, red, green and blue. A stored 0
            ' gives transparent black, which does not compare equal to Color.Empty.
            _lithology_color = System.Drawing.Color.FromArgb(data_reader.Item("Lithology_Color"))
        End If
    End Sub

End Class
