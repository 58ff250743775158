' Holds one stratigraphy entry's name, picture and color, read once from the current row of a
' SqlDataReader and exposed only through read-only properties. Each of the three columns is
' optional. When the reader lacks a column or it holds DBNull, the field falls back to an empty
' string, Nothing or an empty Color.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Stratigraphy_Image
    Private _stratigraphy_name As String = String.Empty
    Private _stratigraphy_image As Image
    Private _stratigraphy_color As Drawing.Color

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Stratigraphy_Name As String
        Get
            Return _stratigraphy_name
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Stratigraphy_Image As Image
        Get
            Return _stratigraphy_image
        End Get
    End Property

    <Display_Property(True, Display_Type.Page_Item)> _
    Public ReadOnly Property Stratigraphy_Color As Drawing.Color
        Get
            Return _stratigraphy_color
        End Get
    End Property

    Public Sub New(ByVal data_reader As SqlClient.SqlDataReader)

        If Not data_reader.FieldExists("Stratigraphy_Name") Then
            _stratigraphy_name = String.Empty
        ElseIf data_reader.Item("Stratigraphy_Name") Is DBNull.Value Then
            _stratigraphy_name = String.Empty
        Else
            _stratigraphy_name = data_reader.Item("Stratigraphy_Name")
        End If

        If Not data_reader.FieldExists("Stratigraphy_Image") Then
            _stratigraphy_image = Nothing
        ElseIf data_reader.Item("Stratigraphy_Image") Is DBNull.Value Then
            _stratigraphy_image = Nothing
        Else
            ' Passing Nothing as the buffer returns the field length, so the array holds
            ' exactly that many bytes. The image is read from the Stratigraphy_Image column,
            ' wherever it stands.
            Dim column As Integer = data_reader.GetOrdinal("Stratigraphy_Image")
            Dim Data(data_reader.GetBytes(column, 0, Nothing, 0, Integer.MaxValue) - 1) As Byte
            data_reader.GetBytes(column, 0, Data, 0, Data.Length)
            ' The MemoryStream is kept rather than disposed, because Image.FromStream needs its
            ' stream to stay open for as long as the image is used.
            Dim MS As New MemoryStream(Data)
            _stratigraphy_image = Image.FromStream(MS)
        End If

        If Not data_reader.FieldExists("Stratigraphy_Color") Then
            ' New Drawing.Color equals Color.Empty, which Check_Stratigraphy_Color in the list
            ' treats as having no color.
            _stratigraphy_color = New Drawing.Color
        ElseIf data_reader.Item("Stratigraphy_Color") Is DBNull.Value Then
            _stratigraphy_color = New Drawing.Color
        Else
            ' The column is read as a 32-bit ARGB integer, e.g. -16776961 (0xFF0000FF) gives
            ' opaque blue. A stored 0 gives transparent black, which does not equal Color.Empty
            ' and so still counts as a set color.
            Me._stratigraphy_color = Drawing.Color.FromArgb(CInt(data_reader.Item("Stratigraphy_Color")))
        End If

    End Sub
End Class
