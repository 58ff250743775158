' Holds one borehole name read from the BoreholeID column of a data reader row, with a database
' null turned into an empty string.
Imports System.Data.SqlClient

Public Class Borehole_ID

    Private _boreholename As String = String.Empty
    Public ReadOnly Property Boreholename() As String
        Get
            Return _boreholename
        End Get
    End Property

    Public Sub New(ByVal dr As SqlDataReader)
        If dr("BoreholeID") Is DBNull.Value Then
            _boreholename = String.Empty
        Else
            _boreholename = dr("BoreholeID")
        End If
    End Sub
End Class
