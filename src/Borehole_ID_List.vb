' Loads every borehole ID the log-sheet stored procedure returns into this list as soon as the
' list is constructed. Each row becomes one Borehole_ID. IsEmpty becomes True only when the
' procedure returns no rows.
Imports System.Data.SqlClient

Public Class Borehole_ID_List
    Inherits List(Of Borehole_ID)

    Private _isEmpty As Boolean

    Public ReadOnly Property IsEmpty
        Get
            Return _isEmpty
        End Get
    End Property

    Sub New()
        Retrieve_Data()
    End Sub


    Private Sub Retrieve_Data()
        Dim conn As SqlConnection
        Dim sqlCmd1 As SqlCommand
        Dim sqlDr1 As SqlDataReader

        conn = New SqlConnection(Database.Connection())
        Try
            conn.Open()
        Catch ex As Exception

            ' The caught exception is not passed on; callers get only this fixed message.
            Throw New Exception("Could not connect to the database, please check the settings and restart")

        End Try

        sqlCmd1 = conn.CreateCommand
        sqlCmd1.CommandType = CommandType.StoredProcedure
        sqlCmd1.CommandText = "spGetBoreHoleIDList_Logsheet"

        Try
            'Populate the sql Data Reader.
            sqlDr1 = sqlCmd1.ExecuteReader

            ' The Finally block closes the connection even if building a Borehole_ID from a row
            ' throws.
            PopulateMembers(sqlDr1)
        Finally
            'close connection
            conn.Close()
        End Try


    End Sub

    Private Sub PopulateMembers(ByVal dr As SqlDataReader)

        If Not dr.HasRows Then
            _isEmpty = True
        Else
            Do While dr.Read
                Add(New Borehole_ID(dr))
            Loop
            dr.Close()
        End If
    End Sub

End Class
